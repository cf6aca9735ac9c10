using System;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Windows.Forms;

namespace DMX_
{
    /// <summary>
    /// Wrappers for the adapter DLL and helpers that turn numeric RDM codes into text for the
    /// operator.
    /// </summary>
    class Functions
    {
        // Link to the library
        [DllImport("enttec.dll")]
        public static extern void ClosePort();
        /// <summary>
        /// Each adapter call assumes enttec.dll is loadable from the process search path. Otherwise
        /// the first call throws DllNotFoundException.
        /// </summary>
        [DllImport("enttec.dll")]                 // Get the number of DMX/RDM adapters connected to the PC
        public static extern UInt16 GetDeviceCount();     // Returns:  number of devices

        [DllImport("enttec.dll")]                                         // Discovery function
        unsafe public static extern UInt16 RDMDiscovery(Byte Continous, Byte* Ready, Byte* Message);
        [DllImport("enttec.dll")]
        [HostProtection(SecurityAction.LinkDemand, UI = true)]
        unsafe public static extern UInt16 RDMInit(UInt32 valore, UInt32* msb, UInt32* lsb, Int32 timeout);

        [DllImport("enttec.dll")]
        public static extern void RDMComms();
        [DllImport("enttec.dll")]
        public static extern void RDMTick();
        /// <summary>
        /// The pointer arguments must stay valid for the whole call. Take them from fixed blocks or
        /// stack locals, never from movable managed memory.
        /// </summary>
        [DllImport("enttec.dll")]
        unsafe public static extern void RDMGet(Byte * SerialNum, Int32 ParamID, Byte DataLength, byte[] Data, byte[] data_ptr, UInt32 * max_size, UInt32 Timeout, UInt16 Sub_Device, UInt16 * ResponseType);

        [DllImport("msvcrt.dll", EntryPoint = "memset", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr MemSet(IntPtr dest, int c, int count);

        [DllImport("enttec.dll")]
        unsafe public static extern void GetDeviceID(int position, Byte * DeviceArray);
        [DllImport("enttec.dll")]
        unsafe public static extern void RDMSet(Byte * SerialNum, Int32 ParamID, Byte DataLength, byte[] Data, byte[] data_ptr, UInt32 * max_size, UInt32 Timeout, UInt16 Sub_Device, UInt16 * ResponseType);

        [DllImport("Kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        unsafe static extern UInt32 CreateThread(UInt32* lpThreadAttributes, UInt32 dwStackSize, ThreadStart lpStartAddress, UInt32 * lpParameter, UInt32 dwCreationFlags, out UInt32 lpThreadId);

        protected Thread writeDMXBUfferThread;


        Boolean closeThread = false;
        Boolean threadActive = false;

        public Functions()
        {

        } 


        /// <summary>
        /// Unpacks raw replies into the device at deviceNumber. Every buffer must hold no fewer
        /// than the bytes read here: data 19, each 32-bit counter 4, and the others 1.
        /// </summary>
        public void setUpData(List<Dispositivo> myListOfDevices, int deviceNumber, byte[] data, byte[] software, byte[] model,
            String UID, int index, byte[] deviceHours, byte[] lampHours,
            byte[] lampStrikes, byte[] lampState, byte[] powerCicle, byte[] realTimeClock, byte[] Boot_Software_Version, byte[] Lamp_On_Mode,
            byte[] Device_Label, byte[] Manufacturer_Label, byte[] ResponseIdentify)
        {

            // Multi-byte fields are big-endian, high byte first. Footprint bytes 0x00,0x10 give
            // 0*256+16 = 16 slots, and start bytes 0x01,0x00 give address 256.
            byte DMXOffset1 = data[10];
            byte DMXOffset2 = data[11];
            byte Personalities1 = data[12];
            byte Personalities2 = data[13];
            byte StartAdd1 = data[14];
            byte StartAdd2 = data[15];
            byte MSysAmount1 = data[16];
            byte MSysAmount2 = data[17];
            byte Sensors = data[18];

            myListOfDevices[deviceNumber].setDeviceID(UID);
            // Protocol version is kept as four hex digits. Bytes 0x01,0x00 give "0100".
            myListOfDevices[deviceNumber].setRdmProtocolVersion(data[0].ToString("X2") + data[1].ToString("X2"));         
            myListOfDevices[deviceNumber].setFootPrint(DMXOffset1 * 256 + DMXOffset2);
            myListOfDevices[deviceNumber].setSoftwareVersionID (System.Text.Encoding.UTF8.GetString(software));
            myListOfDevices[deviceNumber].setNumberOfPersonalities(Personalities2);
            myListOfDevices[deviceNumber].setDMXstartAddress(StartAdd1 * 256 + StartAdd2);
            myListOfDevices[deviceNumber].setSubDeviceCount(MSysAmount1 * 256 + MSysAmount2);
            myListOfDevices[deviceNumber].setSensorCount(Sensors);
            myListOfDevices[deviceNumber].setIdentify(ResponseIdentify);
            
            // A first byte of 0xFF marks a missing or refused reply, and the stored value is left
            // unchanged. This means a genuine counter at or above 0xFF000000 is also skipped.
            if (deviceHours[0] != 0xFF)
            {
                // Bytes 00 00 01 2C give 0*16777216 + 0*65536 + 1*256 + 44 = 300 hours. Once the
                // first byte reaches 0x80 the int result is negative.
                myListOfDevices[deviceNumber].setDeviceHours(deviceHours[0] * 16777216 + deviceHours[1] * 65536 + deviceHours[2] * 256 + deviceHours[3]);
            }

            if (lampHours[0] != 0xFF)
            {
                myListOfDevices[deviceNumber].setLampHours(lampHours[0] * 16777216 + lampHours[1] * 65536 + lampHours[2] * 256 + lampHours[3]);
            }

            if (lampState[0] != 0xFF)
            { 
                myListOfDevices[deviceNumber].setLampState(lampState[0]);
            }

            if (lampStrikes[0] != 0xFF)
            {
                myListOfDevices[deviceNumber].setLampStrikes(lampStrikes[0] * 16777216 + lampStrikes[1] * 65536 + lampStrikes[2] * 256 + lampStrikes[3]);
            }

            if (powerCicle[0] != 0xFF)
            {
                myListOfDevices[deviceNumber].setPowerCicle(powerCicle[0] * 16777216 + powerCicle[1] * 65536 + powerCicle[2] * 256 + powerCicle[3]);
            }

            if (realTimeClock[0] != 0xFF)
            {
                myListOfDevices[deviceNumber].setRealTimeClock(realTimeClock[0] * 16777216 + realTimeClock[1] * 65536 + realTimeClock[2] * 256 + realTimeClock[3]);
            }
            
            if (Boot_Software_Version[0] != 0xFF)
            {
                myListOfDevices[deviceNumber].setBootSoftwareVersion(System.Text.Encoding.ASCII.GetString(Boot_Software_Version));
            }
                // Lamp mode is stored even when the reply was 0xFF. lampOnMode turns that into an
                // empty string.
                myListOfDevices[deviceNumber].setLampMode(Lamp_On_Mode[0]);
            
            if (Device_Label[0] != 0xFF)
            {
                myListOfDevices[deviceNumber].setDeviceLabel(System.Text.Encoding.ASCII.GetString(Device_Label));
            }

            if (Manufacturer_Label[0] != 0xFF)
            {
                myListOfDevices[deviceNumber].setManufacturerLabel(System.Text.Encoding.ASCII.GetString(Manufacturer_Label));
            }
        }

        /// <summary>
        /// Resets both flag arrays. Each must have no fewer than 77 elements, or the loop throws
        /// IndexOutOfRangeException.
        /// </summary>
        public void setSemaphoreToInitialState(Boolean[] hasProgressBarToStop, Boolean[] hasGetStatusToStop)
        {
            for (int i = 0; i < 77; i++)
            {
                hasProgressBarToStop[i] = true;
                hasGetStatusToStop[i] = true;
            }
                
        }

        /// <summary>
        /// Codes with no case, other than 0xFF, also give an empty string, so a blank result cannot
        /// tell unknown from missing.
        /// </summary>
        public String lampOnMode(int i)
        {
            String lampMode = "";
            switch (i)
            {
                case 0:
                    lampMode = "Off";
                    break;

                case 1:
                    lampMode = "DMX";
                    break;

                case 2:
                    lampMode = "On";
                    break;

                case 3:
                    lampMode = "After Calibration";
                    break;
                
                case 0xFF:
                    lampMode = "";
                    break;
            }
            return lampMode;
        }

        /// <summary>
        /// Text for the parameter data-type code. Any code outside 0 to 8 gives an empty string.
        /// </summary>
        public String dataType(int i)
        {
            String data_Type = "";

            switch (i)
            {
                case 0:
                    data_Type = "Not Defined";
                    break;

                case 1:
                    data_Type = "Bit Packed";
                    break;

                case 2:
                    data_Type = "String";
                    break;

                case 3:
                    data_Type = "Array of Unsigned Bytes";
                    break;

                case 4:
                    data_Type = "Array of Signed Bytes";
                    break;

                case 5:
                    data_Type = "Array of Unsigned 16-bit Words";
                    break;

                case 6:
                    data_Type = "Array of Signed 16-bit Words";
                    break;

                case 7:
                    data_Type = "Array of Unsigned 32-bit Words";
                    break;

                case 8:
                    data_Type = "Array of Signed 32-bit Words";
                    break;

            }
            return data_Type;
        }

        /// <summary>
        /// Text for the parameter unit code. Any code outside 0 to 28 gives an empty string, so the
        /// caller cannot tell an unknown code from no text.
        /// </summary>
        public String unitOfMeasure(int i)
        {
            String unit = "";

            switch (i)
            {
                case 0:
                    unit = "None";
                    break;

                case 1:
                    unit = "Centigrade";
                    break;

                case 2:
                    unit = "Volts DC";
                    break;

                case 3:
                    unit = "Volts AC Peak";
                    break;

                case 4:
                    unit = "Volts AC RMS";
                    break;

                case 5:
                    unit = "Ampere DC";
                    break;

                case 6:
                    unit = "Ampere AC Peak";
                    break;

                case 7:
                    unit = "Ampere AC RMS";
                    break;

                case 8:
                    unit = "Hertz";
                    break;

                case 9:
                    unit = "Ohm";
                    break;

                case 10:
                    unit = "Watt";
                    break;

                case 11:
                    unit = "Kilogram";
                    break;

                case 12:
                    unit = "Meters";
                    break;

                case 13:
                    unit = "Meters Squared";
                    break;

                case 14:
                    unit = "Meters Cubed";
                    break;

                case 15:
                    unit = "Kilogram per Meter Cubed";
                    break;

                case 16:
                    unit = "Meters Per Second";
                    break;

                case 17:
                    unit = "Meters Per Second Squared";
                    break;

                case 18:
                    unit = "Newton";
                    break;

                case 19:
                    unit = "Joule";
                    break;

                case 20:
                    unit = "Pascal";
                    break;

                case 21:
                    unit = "Second";
                    break;

                case 22:
                    unit = "Degree";
                    break;

                case 23:
                    unit = "Steradian";
                    break;

                case 24:
                    unit = "Candela";
                    break;

                case 25:
                    unit = "Lumen";
                    break;

                case 26:
                    unit = "Lux";
                    break;

                case 27:
                    unit = "Ire";
                    break;

                case 28:
                    unit = "Byte";
                    break;

            }
            return unit;
        }

        /// <summary>
        /// Shows a modal box for NACK reason codes 0 to 10 and blocks the calling thread until the
        /// operator closes it. Any other code shows nothing.
        /// </summary>
        public void messageBoxNack(Byte response)
        {

            switch (response)
            {
                case (0):
                    MessageBox.Show("The responder cannot comply with request because the message is not implemented in responder.");
                    break;

                case (1):
                    MessageBox.Show("The responder cannot interpret request as controller data was not formatted correctly.");
                    break;

                case (2):
                    MessageBox.Show("The responder cannot comply due to an internal hardware fault.");
                    break;

                case (3):
                    MessageBox.Show("Proxy is not the RDM line master and cannot comply with message.");
                    break;

                case (4):
                    MessageBox.Show("SET Command normally allowed but being blocked currently.");
                    break;

                case (5):
                    MessageBox.Show("Not valid for Command Class attempted. May be used where GET allowed but SET is not supported.");
                    break;

                case (6):
                    MessageBox.Show("Value for given Parameter out of allowable range or not supported.");
                    break;

                case (7):
                    MessageBox.Show("Buffer or Queue space currently has no free space to store data.");
                    break;

                case (8):
                    MessageBox.Show("Incoming message exceeds buffer capacity.");
                    break;

                case (9):
                    MessageBox.Show("Sub-Device is out of range or unknown.");
                    break;

                case (10):
                    MessageBox.Show("The proxy buffer is full and can not store any more Queued Message or Status Message responses.");
                    break;

                default:
                    break;
            }
        }
    }
}
