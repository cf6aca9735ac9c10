/*
 * Declares the native entry points the program calls in enttec.dll, plus memset from msvcrt and
 * CreateThread from Kernel32, and groups helpers around them. setUpData takes raw response buffers
 * for one device and writes the decoded values into the matching Dispositivo in a list, reading
 * fixed offsets and big-endian multi-byte fields. The lookup methods turn numeric codes from
 * Definitions into display text, and messageBoxNack shows a message box for a negative-response
 * reason code. No state is shared between the helpers; each works only on its arguments.
 */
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
    /// The methods are instance methods but read no fields, so any instance gives the same results.
    /// </summary>
    class Functions
    {
        // Link to the library
        [DllImport("enttec.dll")]
        public static extern void ClosePort();
        [DllImport("enttec.dll")]                 // Get the number of DMX/RDM adapters connected to the PC
        public static extern UInt16 GetDeviceCount();     // Returns:  number of devices

        [DllImport("enttec.dll")]                                         // Discovery function
        unsafe public static extern UInt16 RDMDiscovery(Byte Continous, Byte* Ready, Byte* Message);
        /// <summary>
        /// msb and lsb are passed as pointers to unsigned 32-bit values, so callers need an unsafe
        /// context and a fixed or local address for them.
        /// </summary>
        [DllImport("enttec.dll")]
        [HostProtection(SecurityAction.LinkDemand, UI = true)]
        unsafe public static extern UInt16 RDMInit(UInt32 valore, UInt32* msb, UInt32* lsb, Int32 timeout);

        [DllImport("enttec.dll")]
        public static extern void RDMComms();
        [DllImport("enttec.dll")]
        public static extern void RDMTick();
        /// <summary>
        /// The byte[] arguments are marshalled as pointers to their first element, while SerialNum,
        /// max_size and ResponseType are raw pointers the caller must supply from fixed or stack
        /// memory.
        /// </summary>
        [DllImport("enttec.dll")]
        unsafe public static extern void RDMGet(Byte * SerialNum, Int32 ParamID, Byte DataLength, byte[] Data, byte[] data_ptr, UInt32 * max_size, UInt32 Timeout, UInt16 Sub_Device, UInt16 * ResponseType);

        /// <summary>
        /// Fills count bytes at dest with the low byte of c using the C runtime; Cdecl matches that
        /// library's calling convention.
        /// </summary>
        [DllImport("msvcrt.dll", EntryPoint = "memset", CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr MemSet(IntPtr dest, int c, int count);

        [DllImport("enttec.dll")]
        unsafe public static extern void GetDeviceID(int position, Byte * DeviceArray);
        [DllImport("enttec.dll")]
        unsafe public static extern void RDMSet(Byte * SerialNum, Int32 ParamID, Byte DataLength, byte[] Data, byte[] data_ptr, UInt32 * max_size, UInt32 Timeout, UInt16 Sub_Device, UInt16 * ResponseType);

        /// <summary>
        /// Passes a managed ThreadStart delegate as the native start routine; the delegate has to
        /// stay referenced for as long as the native thread may call it, or the garbage collector
        /// can reclaim it. Declared private, so only this class can call it.
        /// </summary>
        [DllImport("Kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        unsafe static extern UInt32 CreateThread(UInt32* lpThreadAttributes, UInt32 dwStackSize, ThreadStart lpStartAddress, UInt32 * lpParameter, UInt32 dwCreationFlags, out UInt32 lpThreadId);

        protected Thread writeDMXBUfferThread;


        Boolean closeThread = false;
        Boolean threadActive = false;

        public Functions()
        {

        } 


        /// <summary>
        /// Fills myListOfDevices[deviceNumber] from the raw buffers, so that entry must already
        /// exist. data must hold at least 19 bytes, every other buffer needs a readable first byte,
        /// and the four-byte counters need four. A first byte of 0xFF in an optional buffer skips
        /// that field, and the device keeps its earlier value.
        /// </summary>
        public void setUpData(List<Dispositivo> myListOfDevices, int deviceNumber, byte[] data, byte[] software, byte[] model,
            String UID, int index, byte[] deviceHours, byte[] lampHours,
            byte[] lampStrikes, byte[] lampState, byte[] powerCicle, byte[] realTimeClock, byte[] Boot_Software_Version, byte[] Lamp_On_Mode,
            byte[] Device_Label, byte[] Manufacturer_Label, byte[] ResponseIdentify)
        {

            // Offsets 10 to 18 of data: two-byte footprint, personality pair, two-byte start
            // address, two-byte sub-device count and one sensor byte, with the high byte first in
            // each pair.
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
            // The protocol version is the first two bytes as four hex digits, e.g. 0x01, 0x00
            // gives "0100".
            myListOfDevices[deviceNumber].setRdmProtocolVersion(data[0].ToString("X2") + data[1].ToString("X2"));         
            // High byte times 256 plus low byte: 0x00, 0x10 gives 16.
            myListOfDevices[deviceNumber].setFootPrint(DMXOffset1 * 256 + DMXOffset2);
            // The whole software array is decoded, so any padding bytes at its end become
            // characters in the string.
            myListOfDevices[deviceNumber].setSoftwareVersionID (System.Text.Encoding.UTF8.GetString(software));
            // Only the second personality byte is stored.
            myListOfDevices[deviceNumber].setNumberOfPersonalities(Personalities2);
            // Same big-endian rule: 0x01, 0x2C gives 256 + 44 = 300.
            myListOfDevices[deviceNumber].setDMXstartAddress(StartAdd1 * 256 + StartAdd2);
            myListOfDevices[deviceNumber].setSubDeviceCount(MSysAmount1 * 256 + MSysAmount2);
            myListOfDevices[deviceNumber].setSensorCount(Sensors);
            myListOfDevices[deviceNumber].setIdentify(ResponseIdentify);
            
            // Four bytes, most significant first: 0x00, 0x00, 0x01, 0x02 gives 256 + 2 = 258. In
            // an unchecked context a first byte from 0x80 to 0xFE wraps the int to a negative
            // value; 0xFF never reaches the sum because of this test.
            if (deviceHours[0] != 0xFF)
            {
                myListOfDevices[deviceNumber].setDeviceHours(deviceHours[0] * 16777216 + deviceHours[1] * 65536 + deviceHours[2] * 256 + deviceHours[3]);
            }

            if (lampHours[0] != 0xFF)
            {
                myListOfDevices[deviceNumber].setLampHours(lampHours[0] * 16777216 + lampHours[1] * 65536 + lampHours[2] * 256 + lampHours[3]);
            }

            // The lamp state is a single byte, so only lampState[0] is read.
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
                // Set with no 0xFF test, so 0xFF is stored as is; lampOnMode later turns that
                // value into an empty string.
                myListOfDevices[deviceNumber].setLampMode(Lamp_On_Mode[0]);
            
            // Labels are decoded as ASCII over the whole array, so bytes above 0x7F become '?' and
            // any padding stays in the string.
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
        /// Sets exactly the first 77 entries of both arrays to true; an array shorter than 77
        /// throws IndexOutOfRangeException, and entries past index 76 are left as they are.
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
        /// Maps a lamp-on-mode code to text; 0xFF, the value setUpData can store unchecked, and any
        /// code without a case both give an empty string.
        /// </summary>
        public String lampOnMode(int i)
        {
            String lampMode = "";
            switch (i)
            {
                case Definitions.E120_LAMP_ON_MODE_OFF:
                    lampMode = "Off";
                    break;

                case Definitions.E120_LAMP_ON_MODE_DMX:
                    lampMode = "DMX";
                    break;

                case Definitions.E120_LAMP_ON_MODE_ON:
                    lampMode = "On";
                    break;

                case Definitions.E120_LAMP_ON_MODE_AFTER_CAL:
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
                case Definitions.E120_DS_NOT_DEFINED:
                    data_Type = "Not Defined";
                    break;

                case Definitions.E120_DS_BIT_FIELD:
                    data_Type = "Bit Packed";
                    break;

                case Definitions.E120_DS_ASCII:
                    data_Type = "String";
                    break;

                case Definitions.E120_DS_UNSIGNED_BYTE:
                    data_Type = "Array of Unsigned Bytes";
                    break;

                case Definitions.E120_DS_SIGNED_BYTE:
                    data_Type = "Array of Signed Bytes";
                    break;

                case Definitions.E120_DS_UNSIGNED_WORD:
                    data_Type = "Array of Unsigned 16-bit Words";
                    break;

                case Definitions.E120_DS_SIGNED_WORD:
                    data_Type = "Array of Signed 16-bit Words";
                    break;

                case Definitions.E120_DS_UNSIGNED_DWORD:
                    data_Type = "Array of Unsigned 32-bit Words";
                    break;

                case Definitions.E120_DS_SIGNED_DWORD:
                    data_Type = "Array of Signed 32-bit Words";
                    break;

            }
            return data_Type;
        }

        /// <summary>
        /// Any code without a case returns an empty string; the text is for display only, while
        /// Parameters keeps the numeric code.
        /// </summary>
        public String unitOfMeasure(int i)
        {
            String unit = "";

            switch (i)
            {
                case Definitions.E120_UNITS_NONE:
                    unit = "None";
                    break;

                case Definitions.E120_UNITS_CENTIGRADE:
                    unit = "Centigrade";
                    break;

                case Definitions.E120_UNITS_VOLTS_DC:
                    unit = "Volts DC";
                    break;

                case Definitions.E120_UNITS_VOLTS_AC_PEAK:
                    unit = "Volts AC Peak";
                    break;

                case Definitions.E120_UNITS_VOLTS_AC_RMS:
                    unit = "Volts AC RMS";
                    break;

                case Definitions.E120_UNITS_AMPERE_DC:
                    unit = "Ampere DC";
                    break;

                case Definitions.E120_UNITS_AMPERE_AC_PEAK:
                    unit = "Ampere AC Peak";
                    break;

                case Definitions.E120_UNITS_AMPERE_AC_RMS:
                    unit = "Ampere AC RMS";
                    break;

                case Definitions.E120_UNITS_HERTZ:
                    unit = "Hertz";
                    break;

                case Definitions.E120_UNITS_OHM:
                    unit = "Ohm";
                    break;

                case Definitions.E120_UNITS_WATT:
                    unit = "Watt";
                    break;

                case Definitions.E120_UNITS_KILOGRAM:
                    unit = "Kilogram";
                    break;

                case Definitions.E120_UNITS_METERS:
                    unit = "Meters";
                    break;

                case Definitions.E120_UNITS_METERS_SQUARED:
                    unit = "Meters Squared";
                    break;

                case Definitions.E120_UNITS_METERS_CUBED:
                    unit = "Meters Cubed";
                    break;

                case Definitions.E120_UNITS_KILOGRAMMES_PER_METER_CUBED:
                    unit = "Kilogram per Meter Cubed";
                    break;

                case Definitions.E120_UNITS_METERS_PER_SECOND:
                    unit = "Meters Per Second";
                    break;

                case Definitions.E120_UNITS_METERS_PER_SECOND_SQUARED:
                    unit = "Meters Per Second Squared";
                    break;

                case Definitions.E120_UNITS_NEWTON:
                    unit = "Newton";
                    break;

                case Definitions.E120_UNITS_JOULE:
                    unit = "Joule";
                    break;

                case Definitions.E120_UNITS_PASCAL:
                    unit = "Pascal";
                    break;

                case Definitions.E120_UNITS_SECOND:
                    unit = "Second";
                    break;

                case Definitions.E120_UNITS_DEGREE:
                    unit = "Degree";
                    break;

                case Definitions.E120_UNITS_STERADIAN:
                    unit = "Steradian";
                    break;

                case Definitions.E120_UNITS_CANDELA:
                    unit = "Candela";
                    break;

                case Definitions.E120_UNITS_LUMEN:
                    unit = "Lumen";
                    break;

                case Definitions.E120_UNITS_LUX:
                    unit = "Lux";
                    break;

                case Definitions.E120_UNITS_IRE:
                    unit = "Ire";
                    break;

                case Definitions.E120_UNITS_BYTE:
                    unit = "Byte";
                    break;

            }
            return unit;
        }

        /// <summary>
        /// Shows one modal box per known reason code and blocks the caller until the user closes
        /// it; any other code shows nothing.
        /// </summary>
        public void messageBoxNack(Byte response)
        {

            switch (response)
            {
                case Definitions.E120_NR_UNKNOWN_PID:
                    MessageBox.Show("The responder cannot comply with request because the message is not implemented in responder.");
                    break;

                case Definitions.E120_NR_FORMAT_ERROR:
                    MessageBox.Show("The responder cannot interpret request as controller data was not formatted correctly.");
                    break;

                case Definitions.E120_NR_HARDWARE_FAULT:
                    MessageBox.Show("The responder cannot comply due to an internal hardware fault.");
                    break;

                case Definitions.E120_NR_PROXY_REJECT:
                    MessageBox.Show("Proxy is not the RDM line master and cannot comply with message.");
                    break;

                case Definitions.E120_NR_WRITE_PROTECT:
                    MessageBox.Show("SET Command normally allowed but being blocked currently.");
                    break;

                case Definitions.E120_NR_UNSUPPORTED_COMMAND_CLASS:
                    MessageBox.Show("Not valid for Command Class attempted. May be used where GET allowed but SET is not supported.");
                    break;

                case Definitions.E120_NR_DATA_OUT_OF_RANGE:
                    MessageBox.Show("Value for given Parameter out of allowable range or not supported.");
                    break;

                case Definitions.E120_NR_BUFFER_FULL:
                    MessageBox.Show("Buffer or Queue space currently has no free space to store data.");
                    break;

                case Definitions.E120_NR_PACKET_SIZE_UNSUPPORTED:
                    MessageBox.Show("Incoming message exceeds buffer capacity.");
                    break;

                case Definitions.E120_NR_SUB_DEVICE_OUT_OF_RANGE:
                    MessageBox.Show("Sub-Device is out of range or unknown.");
                    break;

                case Definitions.E120_NR_PROXY_BUFFER_FULL:
                    MessageBox.Show("The proxy buffer is full and can not store any more Queued Message or Status Message responses.");
                    break;

                default:
                    break;
            }
        }
    }
}
