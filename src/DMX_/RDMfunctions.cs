using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Threading;

namespace DMX_
{
    /// <summary>
    /// Thin wrapper over the native enttec.dll RDM calls. Every method takes the target's UID as a
    /// raw byte pointer, so callers must keep that buffer pinned (as with fixed) for the whole
    /// call.
    /// </summary>
    class RDMfunctions
    {
        #region RDM function Imports
        #region RDM Global
        [DllImport("enttec.dll")]
        public static extern ushort GetDeviceCount();

        [DllImport("msvcrt.dll", EntryPoint = "memset", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr MemSet(IntPtr dest, int c, int count);


        [DllImport("enttec.dll")]
        [HostProtection(SecurityAction.LinkDemand, UI = true)]

        public static unsafe extern ushort RDMInit(uint valore, uint* msb, uint* lsb, int timeout);

        [DllImport("Kernel32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        private static unsafe extern uint CreateThread(uint* lpThreadAttributes, uint dwStackSize, ThreadStart lpStartAddress, uint* lpParameter, uint dwCreationFlags, out uint lpThreadId);

        [DllImport("enttec.dll")]
        public static unsafe extern ushort RDMDiscovery(byte Continous, byte* Ready, byte* Message);

        [DllImport("enttec.dll")]
        public static extern void RDMTick();

        [DllImport("enttec.dll")]
        public static extern void RDMComms();

        [DllImport("enttec.dll")]
        public static unsafe extern void GetDeviceID(int position, byte* DeviceArray);

        [DllImport("enttec.dll")]
        public static unsafe extern void RDMGet(byte* SerialNum, int ParamID, byte DataLength, byte[] Data, byte[] data_ptr, uint* max_size, uint Timeout, ushort Sub_Device, ushort* ResponseType);

        [DllImport("enttec.dll")]
        public static extern void ClosePort();

        [DllImport("enttec.dll")]
        public static unsafe extern void RDMSet(byte* SerialNum, int ParamID, byte DataLength, byte[] Data, byte[] data_ptr, uint* max_size, uint Timeout, ushort Sub_Device, ushort* ResponseType);
        #endregion //RDM Global
        #endregion //RDM function Imports

        #region RDM Functions
        #region RDM Eral Enabling
        /// <summary>
        /// this is the function for enabling writing in EraL MOde
        /// </summary>
        /// <param name="p">the address of the device ok the MORE DEVICNES if we make a broadcast.</param>
        /// <param name="response">the respons, de size is 64 bytes</param>
        /// <param name="lenght">the size os the RDM message Packet.</param>
        /// <returns>the response of the device. if 0, erasing has started</returns>
        public unsafe int SetEralBootRequest(byte* p, byte[] response, byte[] data, byte lenght )
        {
            // PID 0xFFDF is sent with the caller's length. The result is the response type, not a
            // device status byte.
            return SetGeneralRdMfunctions(p, response, data, Definitions.FensazoBootRequest, lenght);
        
        }
        //end region for Eral Data

        #endregion //RDM Eral Enabling

        #region RDM Page Eral
        /// <summary>
        /// this is the function for sending Page
        /// </summary>
        /// <param name="p">the address of the device ok the MORE DEVICNES if we make a broadcast.</param>
        /// <param name="response">the respons, de size is 64 bytes</param>
        /// <param name="lenght">the size os the RDM message Packet.</param>
        /// <returns>the response of the device. if 0, erasing has started</returns>
        public unsafe int SendPage(byte* p, byte[] response, byte[] data, byte lenght)
        {
            // PID 0xF0CB with the caller's page length. Constants.EralWriteEE holds the same
            // value.
            return SetGeneralRdMfunctions(p, response, data, 0xF0CB, lenght);
        }
        //end

        #endregion
        #region EralFirstacess
        /// <summary>
        /// a RDM get for getting the queued message
        /// </summary>
        /// <param name="p"></param>
        /// <param name="response">the respons, de size is 64 bytes</param>
        /// <param name="lenght">This is the size of response,
        /// passed to Get as the reply capacity</param>
        /// <returns></returns>
        public unsafe int getQuequeMessage(byte* p, byte[] response, byte lenght)
        {
            byte[] data = { 0x01, 0x00 };
            uint responseLen = lenght;
            data[0] = 0x01;
            // The two-byte data array is passed with a length of 0x01 and PID 32, so only its
            // first byte is sent.
            return GetGeneralRdMfunctions(p, response, data, Constants.QueuedMessage, 0x01, responseLen);

        }
        #endregion //Early acess

        #region writeEE
        /// <summary>
        /// a RDM set for writing the EE memory of the device
        /// </summary>
        /// <param name="p"></param>
        /// <param name="response">the respons, de size is 64 bytes</param>
        /// <param name="length">the size os the RDM message Packet.</param>
        public unsafe void writeEE(byte* p, byte[] response, byte[] send, byte length)
        {
            // The response type is discarded, so the caller only sees the bytes written into
            // response.
            SetGeneralRdMfunctions(p, response, send, 0xF0CF, length);

        }
        #endregion //Early acess



        #region RDM generic functions
        /// <summary>
        /// this is a gerneric rd Get function
        /// the RD code is the only parameter that tells us the function,
        /// in all functiond that is the only one diferent
        /// </summary>
        private unsafe static int GetGeneralRdMfunctions(byte* p, byte[] response, int rdMcode)
        {
            uint sizeOfRespose = 150;
            ushort responseType = 0;
            string code = rdMcode.ToString("X2");
            // With no parameter data, length 0 and null data are passed. The code string is never
            // used.
            RDMGet(p, rdMcode, 0, null, response, &sizeOfRespose, 200, 0, &responseType);
            return responseType;
        }
        private unsafe static int GetGeneralRdMfunctions(byte* p, byte[] response, byte[] data, int rdMcode, byte lenght, uint responseLen)
        {

            
            ushort responseType = 0;
            RDMGet(p, rdMcode, lenght, data, response, &responseLen, 100, 0, &responseType);
            // Returns the length the native call wrote back, not the response type like the other
            // getters.
            return (int)responseLen;
        }


        /// <summary>
        /// Sends only `lenght` bytes of data with a 100 ms timeout. The result is the native
        /// response type, which starts at 10 so a value left unchanged by the call can be told
        /// apart.
        /// </summary>
        private unsafe static int SetGeneralRdMfunctions(byte* p, byte[] response, byte[] data, int rdMcode, byte lenght)
        {
            uint maxsize = 150;
            // Stays 10 if the native call does not write a response type.
            ushort responseType = 10;

            RDMSet(p, rdMcode, lenght, data, response, &maxsize, 100, 0, &responseType);
            return responseType;
        }
        #endregion //rdm generic

        /// <summary>
        /// msb and lsb are copied onto the stack, so any values RDMInit writes through these
        /// pointers are lost to the caller.
        /// </summary>
        public unsafe ushort GetRdmInit(uint valore, uint msb, uint lsb, int timeout)
        {
            return RDMInit(valore, &msb, &lsb, timeout);
        }

        public void SetClosePort()
        {
           ClosePort();
        }

       public unsafe void getDeviceID(int index, byte* deviceArray)
        {
            RDMfunctions.GetDeviceID(index, deviceArray);
        }

        /// <summary>
        /// The thread id comes back through a by-value parameter, so the caller never sees it.
        /// CreateThread returns a handle value or 0.
        /// </summary>
        public unsafe uint CreateThread(ThreadStart myfun, uint lpThreadId)
        {
            return RDMfunctions.CreateThread(null, 0, myfun, null, 0, out lpThreadId); 
        }
        public unsafe uint createThread(ThreadStart myfun, uint lpThreadID)
        {
            return RDMfunctions.CreateThread(null, 0, myfun, null, 0, out lpThreadID);
        }


        /// <param name="modelID">this is the ID of the model</param>
        /// <param name="dev"></param>
        /// <returns></returns>
        public unsafe int setDeviceModelID(byte modelID, byte* dev)
        {
            uint max_size = 150;
            ushort responseType = 0;
            byte[] send = new byte[1];
            send[0] = modelID;
            // One data byte with a null reply buffer, so only the response type is reported.
            RDMfunctions.RDMSet(dev, 0xF0CA, 1, send, null, &max_size, 200, 0, &responseType);
            return responseType;
        }


        public void useRDMComms()
        {
            RDMfunctions.RDMComms();
        }

        public void useRDMTick()
        {
            RDMfunctions.RDMTick();
        }

        public int getDeviceCount()
        {
            return RDMfunctions.GetDeviceCount();
        }

       

        public unsafe int getRDMdiscovery(byte Continous, byte* Ready, byte* Message)
        {
            return RDMfunctions.RDMDiscovery(Continous, Ready, Message);
        }

        #region RDM_Init_ClosePort
        public void setClosePort()
        {
            ClosePort();
        }

        public unsafe ushort getRDMInit(uint valore, uint msb, uint lsb, int timeout)
        {
            return RDMInit(valore, &msb, &lsb, timeout);
        }
        #endregion
        #region GET RDM functions

        /// <summary>
        /// this function gets the device model description as strin
        /// and puts the string in a string arrayin the imput parameter
        /// empthy model desription manay returns as latin1
        /// </summary>
        /// <param name="p">this is the device address</param>
        /// <param name="Response_Device_Model"> the firts shoudte device model
        /// the array hast to have 33 elemnst maz</param>
        /// <returns>returns the rdm response</returns>
        public unsafe int getDeviceModelDescription(byte* p, byte[] Response_Device_Model)
        {
            uint max_size = 150;
            ushort responseType = 0;
            // Every getter below passes a reply buffer that must hold at least max_size (150)
            // bytes. The native call may write up to that many.
            RDMGet(p, Constants.DeviceModelDescription, 0, null, Response_Device_Model, &max_size, 200, 0, &responseType);
            return responseType;
        }
       

        public unsafe int getDeviceInfo(byte* p, byte[] Response_Device_Info)
        {

            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.DeviceInfo, 0, null, Response_Device_Info, &max_size, 200, 0, &responseType);
            return responseType;
        }
        public unsafe int getSoftwareVersionLabel(byte* p, byte[] Response_Software_Version)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.SoftwareVersionLabel, 0, null, Response_Software_Version, &max_size, 200, 0, &responseType);
            return responseType;
        }
        public unsafe int getDeviceHours(byte* p, byte[] Response_Device_Hours)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.DeviceHours, 0, null, Response_Device_Hours, &max_size, 200, 0, &responseType);
            return responseType;
        }
        public unsafe int getLampHours(byte* p, byte[] Response_Lamp_Hours)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.LampHours, 0, null, Response_Lamp_Hours, &max_size, 200, 0, &responseType);
            return responseType;
        }
        public unsafe int getLampStrikes(byte* p, byte[] Response_Lamp_Strikes)
        {

            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.LampStrikes, 0, null, Response_Lamp_Strikes, &max_size, 200, 0, &responseType);
            return responseType;
        }


        public unsafe int getLampState(byte* p, byte[] Response_Lamp_State)
        {

            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.LampState, 0, null, Response_Lamp_State, &max_size, 200, 0, &responseType);
            return responseType;
        }
        public unsafe int getPowerCicles(byte* p, byte[] Response_Power_Cicle)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.DevicePowerCycles, 0, null, Response_Power_Cicle, &max_size, 200, 0, &responseType);
            return responseType;
        }

        public unsafe int getRealTimeClock(byte* p, byte[] Response_Real_Time_Clock)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.RealTimeClock, 0, null, Response_Real_Time_Clock, &max_size, 200, 0, &responseType);
            return responseType;
        }

        public unsafe int getBootSoftwareVersion(byte* p, byte[] Response_Boot_Software_Version)
        {

            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.BootSoftwareVersionLabel, 0, null, Response_Boot_Software_Version, &max_size, 200, 0, &responseType);
            return responseType;
        }

        public unsafe int getLampOnMode(byte* p, byte[] Response_Lamp_On_Mode)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.LampOnMode, 0, null, Response_Lamp_On_Mode, &max_size, 200, 0, &responseType);
            return responseType;
        }
        public unsafe int getDeviceLabel(byte* p, byte[] Response_Device_Label)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.DeviceLabel, 0, null, Response_Device_Label, &max_size, 200, 0, &responseType);
            return responseType;
        }
        public unsafe int getManufacturerLabel(byte* p, byte[] Response_Manufacturer_Label)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.ManufacturerLabel, 0, null, Response_Manufacturer_Label, &max_size, 200, 0, &responseType);
            return responseType;
        }

        public unsafe int getIdentifyDevice(byte* p, byte[] ResponseIdentify)
        {

            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.IdentifyDevice, 0, null, ResponseIdentify, &max_size, 200, 0, &responseType);
            return responseType;
        }

        public unsafe int getDMXpersonality(byte* p, byte[] Response)
        {
            uint max_size = 150;
            ushort responseType = 0;
            // This GET carries no parameter data.
            RDMGet(p, Constants.DmxPersonality, 0x00, null, Response, &max_size, 200, 0, &responseType);
            return responseType;
        }
        public unsafe int getDMXpersonalityDescription(byte* p, byte[] Response, int j)
        {

            byte[] PersonalityDescriptionNumber = new byte[1];
            PersonalityDescriptionNumber[0] = (byte)j;
            uint max_size = 150;
            ushort responseType = 0;


            // The personality index is cast to a byte, so j must be 0..255. That one byte is the
            // whole parameter data.
            RDMGet(p, Constants.DmxPersonalityDescription, 0x01, PersonalityDescriptionNumber, Response, &max_size, 200, 0, &responseType);
            return responseType;
        }
        #endregion //GET RDM functions

        #region SET  RDM functions
        public unsafe int setIdentifyDevice(byte* p, byte[] Response_Data, byte[] Send_Data)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMSet(p, Constants.IdentifyDevice, 1, Send_Data, Response_Data, &max_size, 200, 0, &responseType);
            return responseType;
        }

        /// <summary>
        /// a RDM set for setting the device Start of the device.
        /// </summary>
        /// <param name="p"></param>
        /// <param name="Response_Data"></param>
        /// <param name="Send_Data"></param>
        /// <returns></returns>
        public unsafe int setStartAddress(byte* p, byte[] Response_Data, byte[] Send_Data)
        {
            Console.WriteLine("Set Device StartAddress");
            return SetGeneralRdMfunctions(p, Response_Data, Send_Data, Constants.DmxStartAddress);
        }
        /// <summary>
        /// Overload for standard sets: always passes a data length of 2 (the start address, its
        /// only caller) and a 200 ms timeout, whatever the size of sendData.
        /// </summary>
        private unsafe static int SetGeneralRdMfunctions(byte* p, byte[] responseData, byte[] sendData, int rdMcode)
        {
            uint maxSize = 150;
            ushort responseType = 0;
            RDMSet(p, rdMcode, 2, sendData, responseData, &maxSize, 200, 0, &responseType);
            return responseType;
        }

        public unsafe int setDeviceLabel(byte* p, byte[] Response_Data, byte[] Send_Device_Label)
        {
            uint max_size = 150;
            ushort responseType = 0;
            // Label writes always pass 0x20 (32) bytes, so Send_Device_Label must hold at least 32
            // bytes.
            RDMSet(p, Constants.DeviceLabel, Definitions.RDM_MAX_STRING_LENGTH, Send_Device_Label, Response_Data, &max_size, 200, 0, &responseType);
            return responseType;
        }

        /// <summary>
        /// a RDM set for setting the device Personality:
        /// DMX ones, and five, for example.
        /// </summary>
        /// <param name="p"></param>
        /// <param name="Response_Data"></param>
        /// <param name="Send_Data"></param>
        /// <returns></returns>
        public unsafe int setDevicePersonality(byte* p, byte[] Response_Data, byte[] Send_Data)
        {
            uint max_size = 150;
            ushort responseType = 0;
            // Sends the one-byte personality number from Send_Data[0].
            RDMSet(p, Constants.DmxPersonality, 1, Send_Data, Response_Data, &max_size, 200, 0, &responseType);
            return responseType;
        }

        #endregion //SET RDM functions

        public unsafe int getSensorValue(byte* p, byte[] Resp, byte[] Data, uint Response_Len)
        {
            ushort responseType = 0;
            // Response_Len is the caller's reply capacity. One byte of Data is sent, used as the
            // sensor index.
            RDMGet(p, Constants.SensorValue, 1, Data, Resp, &Response_Len, 200, 0, &responseType);
            return responseType;
        }
        public unsafe int getSupportedParameters(byte* p, byte[] Response)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.SupportedParameters, 0x00, null, Response, &max_size, 200, 0, &responseType);
            return responseType;
        }
        public unsafe uint getParameterDescritpion(byte* p, byte[] Resp, byte[] Data)
        {
            uint max_size = 150;
            ushort responseType = 0;
            RDMGet(p, Constants.ParameterDescription, 0x02, Data, Resp, &max_size, 200, 0, &responseType);
            // Returns the reply length reported by the native call, not the response type.
            return max_size;

        }

        public unsafe int getParameterValue(List<Dispositivo> myListOfDevices, int indexDevices, string ParamCodeText, string ParamPDLText)
        {
            byte[] SerialNum = new byte[6];
            int Result_Int = 0;
            // getDevID() is pinned only inside this block, so the pointer must not be kept after
            // the call returns.
            fixed (byte* p = myListOfDevices[indexDevices].getDevID())
            {
                byte[] response = new byte[2];
                byte[] preliminarResult = new byte[150];
                byte[] data = new byte[150];
                uint responseLen = 150;
                ushort responseType = 0;
            
                // The parameter code is typed as hex text, e.g. "F0CF" becomes 61647. The PDL text
                // is decimal, and Byte.Parse throws on values above 255.
                int ParamCode = Convert.ToInt32(ParamCodeText, 16);
                byte ParamPDL = Byte.Parse(ParamPDLText);


                // responseLen goes in as the buffer capacity (150) and is read back as the number
                // of bytes returned. The loop below relies on the value after the call. The GET
                // carries no parameter data.
                RDMGet(p, ParamCode, 0, null, preliminarResult, &responseLen, 200, 0, &responseType);
                // Weights for up to four bytes, lowest first, matching the reverse walk of the
                // loop below.
                int[] multiplicadorResult = { 1, 256, 256 * 256, 256 * 256 * 256 };
                int MultplicadorIdex = 0;
                Result_Int = 0;

                // Bytes are read from the last returned byte backwards, so the first byte gets the
                // highest weight (big-endian). Example: bytes 0x01, 0x2C give 1*256 + 44 = 300.
                // More than four bytes would run past multiplicadorResult and throw.
                for (int i = (int)responseLen - 1; i >= 0; i--)
                {
                    Result_Int += preliminarResult[i] * multiplicadorResult[MultplicadorIdex];
                    MultplicadorIdex++;
                }//for
                return Result_Int;
            } //pointer
        }//parameter value function

        public unsafe int setParameterValue(List<Dispositivo> myListOfDevices, int indexDevices, string ParamSetGetValue, string ParamCodeText, string ParamPDLText, string ParamMinValueText, string ParamMaxValueText)
        {
            byte[] SerialNum = new byte[6];
            int Result_Int = 0;

            fixed (byte* p = myListOfDevices[indexDevices].getDevID())
            {
                byte[] response = new byte[2];
                byte[] preliminarResult = new byte[150];
                byte[] data = new byte[150];
                uint responseLen = 150;
                ushort responseType = 0;
               

                int ParamCode = Convert.ToInt32(ParamCodeText, 16);
                byte ParamPDL = Byte.Parse(ParamPDLText);

                int ParamValue = 0;
                // An empty value string sends 0 and skips the range check. A non-empty value
                // outside min..max returns 5 and nothing is sent.
                if (ParamSetGetValue != "")
                {
                    ParamValue = Int32.Parse(ParamSetGetValue);
                    if (Int32.Parse(ParamSetGetValue) < Int32.Parse(ParamMinValueText) || Int32.Parse(ParamSetGetValue) > Int32.Parse(ParamMaxValueText))
                    {
                        return 5;
                    }
                }//if  Not empthy
                // Only PDL 1 and 2 are packed. The value goes out big-endian, so 300 becomes 0x01,
                // 0x2C. Any other PDL sends the two zero bytes of response unchanged.
                if (ParamPDL == 1)
                    response[0] = (byte)ParamValue;
                if (ParamPDL == 2)
                {
                    response[0] = (byte)(ParamValue / 256);
                    response[1] = (byte)(ParamValue % 256);
                   
                }

                RDMSet(p, ParamCode, ParamPDL, response, preliminarResult, &responseLen, 200, 0, &responseType);
                // Returns the second byte of the device reply rather than the response type.
                return preliminarResult[1];
            }//pointer
        }//parameter value function
        #endregion //RDM Functions
    }//class
}//namespace DMX_
