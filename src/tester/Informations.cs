/*
 * Builds a Dispositivo for each discovered device by index: getDeviceID fills a 6-byte UID, then
 * device info, model description, label and identify replies are fetched into reused 150-byte
 * buffers and copied onto the device. A per-model tally then becomes the summary text handed back
 * through result, one line per model with its description from TableOfModelIDS.
 */
using DMX_;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace Tester
{
    class Informations
    {
        private RDMfunctions myRDMfunctions = new RDMfunctions();
        private TableOfModelIDS myTable = new TableOfModelIDS();

        private byte[] Response_Device_Info = new byte[150];
        private byte[] Response_Device_Model = new byte[150];
        private byte[] ResponseIdentify = new byte[150];
        private byte[] Response_Device_Label = new byte[150];
        /// <summary>
        /// One counter per possible 16-bit model ID; as a field it is never reset, so tallies add
        /// up across calls on the same instance.
        /// </summary>
        private int[] DeviceTipesCounter = new int[65536];

        [DllImport("enttec.dll", EntryPoint = "RDMGet")]
        public static extern unsafe void RDMGet(byte* SerialNum,
            int ParamID, byte DataLength, byte[] Data, byte[] data_ptr, uint* max_size, uint Timeout,
            ushort Sub_Device, ushort* ResponseType);

        /// <summary>
        /// result is passed by reference, so the summary built here reaches the caller. Devices
        /// are appended to the list, so indexing by iCounter assumes the list starts empty.
        /// </summary>
        public unsafe void get(List<Dispositivo> myListOfDevices, int totalDeviceCount, ref string result)
        {
            result ="Sono Stati Trovati: \n\r" ;
            for (int iCounter = 0; iCounter < totalDeviceCount; iCounter++)
            {
                // A fresh 6-byte UID buffer per device, pinned so the native calls can fill it and
                // setDevID can read it.
                fixed (byte* DestDevIDPtr = new byte[6])
                {
                    Dispositivo myDevice = new Dispositivo();
                    myListOfDevices.Add(myDevice);
                    myRDMfunctions.getDeviceID(iCounter, DestDevIDPtr);

                    // Twelve uppercase hex digits, two per UID byte, in byte order.
                    string devID = (*(DestDevIDPtr + 0)).ToString("X2") + 
                        (*(DestDevIDPtr + 1)).ToString("X2") + 
                        (*(DestDevIDPtr + 2)).ToString("X2") + 
                        (*(DestDevIDPtr + 3)).ToString("X2") + 
                        (*(DestDevIDPtr + 4)).ToString("X2") + 
                        (*(DestDevIDPtr + 5)).ToString("X2");

                    myRDMfunctions.getDeviceInfo(DestDevIDPtr, Response_Device_Info);
                    myRDMfunctions.getDeviceModelDescription(DestDevIDPtr, Response_Device_Model);
                    myRDMfunctions.getDeviceLabel(DestDevIDPtr, Response_Device_Label);
                    myRDMfunctions.getIdentifyDevice(DestDevIDPtr, ResponseIdentify);

                    myListOfDevices[iCounter].setDevID(DestDevIDPtr);
                    myListOfDevices[iCounter].setDeviceModelDescription(Encoding.UTF8.GetString(Response_Device_Model));
                    myListOfDevices[iCounter].setDeviceID(devID);
                    //Device Info
                    myListOfDevices[iCounter].setRdmProtocolVersion
                        (Response_Device_Info[0].ToString("X2") + Response_Device_Info[1].ToString("X2"));
                    // Two-byte fields of the info reply are read high byte first: footprint bytes
                    // 0 and 3 give 3, start-address bytes 1 and 44 give 300.
                    myListOfDevices[iCounter].setFootPrint(Response_Device_Info[10]*256 +
                                                                    Response_Device_Info[11]);
                    myListOfDevices[iCounter].setDeviceModelID(Response_Device_Info[2]*256 + Response_Device_Info[3]);
                    
                    // Personality count and sensor count are single bytes, at positions 13 and 18.
                    myListOfDevices[iCounter].setNumberOfPersonalities(Response_Device_Info[13]);
                    myListOfDevices[iCounter].setDMXstartAddress(Response_Device_Info[14]*256 +
                        Response_Device_Info[15]);
                    myListOfDevices[iCounter].setSubDeviceCount(Response_Device_Info[16] * 256 +
                        Response_Device_Info[17]);
                    myListOfDevices[iCounter].setSensorCount(Response_Device_Info[18]);
                    myListOfDevices[iCounter].setIdentify(ResponseIdentify);
                }
                // Tallies devices per model ID; the counter array covers every 16-bit model ID.
                DeviceTipesCounter[myListOfDevices[iCounter].getDeviceModelID()]++;
            }

            // Scans the IDs in ascending order, so the summary lists models by ID, each line
            // ending in a newline and then a carriage return.
            for (int modelID = 0; modelID < 65536; modelID++)
            {
                int modelCount = DeviceTipesCounter[modelID];
                if (modelCount > 0)
                    result += modelCount.ToString() + ": " + myTable.getModelDescription(modelID) + "\n\r";
            }
        }
    }
}
