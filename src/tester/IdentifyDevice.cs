/*
 * Sends RDM identify, model-ID and start-address requests to devices in a list of Dispositivo,
 * pinning each device's ID array so RDMfunctions can take it as a pointer. After each identify
 * request that is not NACKed, the state is read back with getIdentifyDevice and stored on the
 * device with setIdentify.
 */
using DMX_;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using MessageBoxIcon = System.Windows.Forms.MessageBoxIcon;

namespace Tester
{
    class IdentifyDevice
    {
        private RDMfunctions myRDMfunctions = new RDMfunctions();

        /// <summary>
        /// Only devices whose isController() equals controller are addressed, and the single sleep
        /// of timeout milliseconds comes after the whole list, not per device.
        /// </summary>
        public unsafe void set(List<Dispositivo> myListOfDevices, int identifyValue, bool controller, int timeout)
        {
            for (int i = 0; i < myListOfDevices.Count; i++)
            {
                if (myListOfDevices[i].isController() == controller)
                {
                    byte[] PayLoad = new byte[150];
                    byte[] ResponseIdentify = new byte[150];
                    fixed (byte* DestDevIDPtr = myListOfDevices[i].getDevID())
                    {
                        PayLoad[0] = (byte)identifyValue;
                        // A NACKed device gets no read-back, so its stored identify state stays as
                        // it was.
                        if ((myRDMfunctions.setIdentifyDevice(DestDevIDPtr, ResponseIdentify, PayLoad)) != Constants.ResponseTypeNackReason)
                        {
                            myRDMfunctions.getIdentifyDevice(DestDevIDPtr, ResponseIdentify);
                            myListOfDevices[i].setIdentify(ResponseIdentify);
                        }
                        else
                            Console.WriteLine("NACK");
                    }
                }
            }
            System.Threading.Thread.Sleep(timeout);
        }
        /// <summary>
        /// Queries the device afresh rather than using its stored identify state.
        /// </summary>
        public unsafe bool isIdentifyOn(List<Dispositivo> myListOfDevices, int deviceNumber)
        {
            fixed (byte* DestDevIDPtr = myListOfDevices[deviceNumber].getDevID())
            {
                byte[] ResponseIdentify = new byte[150];
                myRDMfunctions.getIdentifyDevice(DestDevIDPtr, ResponseIdentify);
                // Only the first response byte counts: 0 means off, any other value on.
                if (ResponseIdentify[0] == 0)
                    return false;
                else 
                    return true;
            }
        }

        /// <summary>
        /// Non-controller devices whose model ID differs from modelID are rewritten: those
        /// reporting 0xC9 without asking, the others only after Yes in a dialog, during which the
        /// device is identified and afterwards switched back off.
        /// </summary>
        public unsafe int checkDeviceModelID(List<Dispositivo> myListOfDevices, byte modelID)
        {
            int count = 0;
            for (int i = 0; i < myListOfDevices.Count; i++)
            {
                fixed (byte* DestDevIDPtr = myListOfDevices[i].getDevID())
                {
                    if (myListOfDevices[i].isController() == false &&
                        myListOfDevices[i].getDeviceModelID() != modelID)
                    {
                        if (myListOfDevices[i].getDeviceModelID() == 0xC9)
                        {
                            myRDMfunctions.setDeviceModelID(modelID, DestDevIDPtr);

                        }
                        else
                        {
                            setIdentifyDevice(myListOfDevices, 1, i);
                            if (MessageBox.Show("This device has a wrong model IDDo you want to correct it?",
                                "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) ==
                                DialogResult.Yes)
                            {
                                myRDMfunctions.setDeviceModelID(modelID, DestDevIDPtr);
                            }

                            setIdentifyDevice(myListOfDevices, 0, i);
                        }
                    }
                }
            }
            return (myListOfDevices.Count - count);
        }

        /// <summary>
        /// The same request and read-back as set, for one device by index, without the controller
        /// filter or the pause.
        /// </summary>
        public unsafe void setIdentifyDevice(List<Dispositivo> myListOfDevices, int identifyValue, int indexDevices)
        {
            byte[] PayLoad = new byte[150];
            byte[] ResponseIdentify = new byte[150];
            fixed (byte* destDevIDptr = myListOfDevices[indexDevices].getDevID())
            {
                PayLoad[0] = (byte)identifyValue;
                if ((myRDMfunctions.setIdentifyDevice(destDevIDptr, ResponseIdentify, PayLoad)) != Constants.ResponseTypeNackReason)
                {
                    myRDMfunctions.getIdentifyDevice(destDevIDptr, ResponseIdentify);
                    myListOfDevices[indexDevices].setIdentify(ResponseIdentify);
                }
            }
        }

        /// <summary>
        /// Sends the start address high byte first and returns the response type (2 is a NACK).
        /// </summary>
        public unsafe int setDMXaddress(List<Dispositivo> myListOfDevices, int indexDevices, int address)
        {
            byte[] PayLoad = new byte[150];
            byte[] ResponseData = new byte[150];
            fixed (byte* destDevIDptr = myListOfDevices[indexDevices].getDevID())
            {
                // Example: address 300 gives 1 and 44, since 1 × 256 + 44 = 300.
                PayLoad[0] = (byte)(address / 256);
                PayLoad[1] = (byte)(address % 256);
                return myRDMfunctions.setStartAddress(destDevIDptr, ResponseData, PayLoad);
            }
        }
    }
}
