/*
 * Drives a USB DMX widget through the native D2XX driver. CommunicateDmx opens device 0 via
 * FTDI_OpenDevice, which handshakes with a parameters request and its reply. It then resends the
 * shared 513-byte _buffer every 25 ms until setDMX(false) or a failed write, and ends with Stop,
 * which sends a minimum frame and closes the handle. FTDI_SendData frames each message as start
 * code, label, two length bytes, data and end code before Write passes it to the driver. Status,
 * Connected and Done carry driver results between calls, and alternateColors rewrites _buffer in
 * timed ramps, so frames sent meanwhile carry them.
 */
using System;
using System.Linq;
using System.Runtime.ExceptionServices;

#pragma warning disable 169

namespace Tester
{
    /// <summary>
    ///     Class for managing DMX
    /// </summary>
    internal class DMXmanager
    {

        /// <summary>
        /// Counts every open attempt FTDI_OpenDevice makes on this instance; the count appears in
        /// its log line.
        /// </summary>
        public int StartCounter = 0;

        /// <summary>
        /// Gates FTDI_SendData and FTDI_ReceiveData, which return false at once while it is false;
        /// Write clears it on any driver error and Stop clears it after closing.
        /// </summary>
        public bool Connected;

        public bool allowshowdisplay;

        protected const ushort FlowNone = 0;

        /// <summary>
        ///     Label for retrieving widget parameters
        /// </summary>
        protected const int GetWidgetParams = 3;

        /// <summary>
        ///     Label for retrieving widget serial number
        /// </summary>
        protected const int GetWidgetSn = 10;

        protected const bool NoResponse = false;

        protected const byte ParityNone = 0;

        /// <summary>
        ///     Label for setting widget parameters
        /// </summary>
        protected const int SetDmxTxMode = 6;

        protected const byte StopBits2 = 2;

        /// <summary>
        /// Native calls return their status as this enum, so members keep their implicit values
        /// counting up from 0, with FtOk as 0; reordering or inserting members changes how every
        /// returned code is read.
        /// </summary>
        protected enum FtStatus
        {
            FtOk,
            FtInvalidHandle,
            FtDeviceNotFound,
            FtDeviceNotOpened,
            FtIoError,
            FtInsufficientResources,
            FtInvalidParameter,
            FtInvalidBaudRate,
            FtDeviceNotOpenedForErase,
            FtDeviceNotOpenedForWrite,
            FtFailedToWriteDevice,
            FtEepromReadFailed,
            FtEepromWriteFailed,
            FtEepromEraseFailed,
            FtEepromNotPresent,
            FtEepromNotProgrammed,
            FtInvalidArgs,
            FtOtherError
        }

        protected const byte PurgeRx = 1;

        /// <summary>
        ///     Purge transmit and receive buffers
        /// </summary>
        protected const byte PurgeTx = 2;

        private const int ByteLength = 8;

        /// <summary>
        ///     Length of DMX header
        /// </summary>
        private const int DmxHeaderLength = 4;

        /// <summary>
        ///     Length of DMX message
        /// </summary>
        private const int DmxPacketSize = 512;

        /// <summary>
        ///     DMX start code Enttec
        /// </summary>
        private const byte DmxStartCode = 126;

        private const int GetWidgetParamsReply = 3;

        private const byte LowByteMask = 255;

        private const int OneByte = 1;

        /// <summary>
        ///     8 Bits Constant
        /// </summary>
        protected const byte Bits8 = 8;

        /// <summary>
        ///     End Code for Enttec
        /// </summary>
        protected const byte DmxEndCode = 231; //address doesn't exist hex addr 0xE7

        /// <summary>
        ///     FTDI Driver status
        /// </summary>
        protected FtStatus Status;

        protected bool Done;

        /// <summary>
        ///     DMX limits. Can't send anything lower that the minimum or higher than the maximum.
        /// </summary>
        protected DmxLimits Limits;

        protected bool NewData;

        /// <summary>
        /// Filled by FT_Open in FTDI_OpenDevice and passed to every later native call, including
        /// the closes in Stop.
        /// </summary>
        private uint _handle;

        #region extern

        /// <summary>
        /// The native read and write take an unmanaged buffer, so Read and Write copy through
        /// memory from Marshal.AllocHGlobal instead of passing the managed array.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("FTD2XX.dll")]
        private static extern FtStatus FT_Read(uint ftHandle, System.IntPtr lpBuffer, uint dwBytesToRead, ref uint lpdwBytesReturned);

        [System.Runtime.InteropServices.DllImport("FTD2XX.dll")]
        protected static extern FtStatus FT_Close(uint ftHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.dll")]
        [HandleProcessCorruptedStateExceptions]
        protected static extern FtStatus FT_Open(uint uiPort, ref uint ftHandle);

        [System.Runtime.InteropServices.DllImport("FTD2XX.dll")]
        private static extern FtStatus FT_Write(uint ftHandle, System.IntPtr lpBuffer, uint dwBytesToRead, ref uint lpdwBytesWritten);

        [System.Runtime.InteropServices.DllImport("FTD2XX.dll")]
        protected static extern FtStatus FT_GetDriverVersion(uint ftHandle, ref uint lpdwVersion);

        [System.Runtime.InteropServices.DllImport("FTD2XX.dll")]
        protected static extern FtStatus FT_GetLatencyTimer(uint ftHandle, ref byte pucTimer);

        [System.Runtime.InteropServices.DllImport("FTD2XX.dll")]
        protected static extern FtStatus FT_SetTimeouts(uint ftHandle, uint readTimeout, uint writeTimeout);

        [System.Runtime.InteropServices.DllImport("FTD2XX.dll")]
        protected static extern FtStatus FT_Purge(uint ftHandle, uint dwMask);
#endregion

        #region RDM DMX struct
        /// <summary>
        /// Field order matches the first five bytes of the parameters reply, which FTDI_OpenDevice
        /// copies in one by one; Marshal.SizeOf of this struct, 5 bytes with these fields, also
        /// sizes the receive buffer, so adding a field changes how many reply bytes are copied.
        /// </summary>
        protected struct DmxusbproParamsType
        {
            public byte UserSizeLsb;

            public byte UserSizeMsb;

            public byte BreakTime;

            public byte MaBTime;

            public byte RefreshRate;
        }
        #endregion

        #region C# ENTTEC COMMUNICATION
        
        /// <summary>
        /// Blocks the calling thread for the whole transmission and returns only after Stop, except
        /// when the device does not open, where it returns without calling Stop.
        /// </summary>
        public void CommunicateDmx()
        {
            // Start DMX transmission

            var status = FtStatus.FtOk;
            // Up to six open attempts 100 ms apart: the sixth failure brings the counter to 6,
            // which passes the check against 5.
            var tryChonnected = 0;
            while (!FTDI_OpenDevice(0, ref status))
            {
                tryChonnected++;
                System.Threading.Thread.Sleep(100);
                if (tryChonnected > 5)
                    return;
            }

            // FTDI_OpenDevice can return true while status still holds the result of the
            // serial-number request, so a driver error there ends the method here.
            if (status != FtStatus.FtOk)
                return;

            // Each pass frames all 513 bytes of _buffer into a 518-byte packet with label 6; the
            // 25 ms pause plus the write time sets the frame rate. A failed write ends the loop.
            while (sendDMX)
            {
                Connected = true;
                if (!FTDI_SendData(_handle, SetDmxTxMode, _buffer, ref status))
                    break;
                System.Threading.Thread.Sleep(25);
            }
            // Reached on both exits from the loop. After a driver error Connected is already
            // false, so Stop's final frame is refused and only the close runs.
            Stop();
        }

        /// <summary>
        /// Cycles blue, red, green and white ramps. Each ramp takes 25 steps of 50 ms plus a 4 s
        /// hold and is followed by 100 ms, so one cycle lasts 4 × 5350 ms = 21.4 s; sendDMX is
        /// checked only between cycles, so setDMX(false) can take that long to end this loop.
        /// </summary>
        public void alternateColors()
        {
            while (sendDMX)
            {
                sendBlue();
                System.Threading.Thread.Sleep(100);
                sendRed();
                System.Threading.Thread.Sleep(100);
                sendGreen();
                System.Threading.Thread.Sleep(100);
                sendWhite();
                System.Threading.Thread.Sleep(100);
            }
        }
        
        private void sendWhite()
        {
            upAndDownRoutine(0, true);
        }

        private void sendRed()
        {
            upAndDownRoutine(2, false);
        }

        private void sendBlue()
        {
            upAndDownRoutine(1, false);
        }

        private void sendGreen()
        {
            upAndDownRoutine(0, false);
        }

        /// <summary>
        /// Slot 0 plus 512 channels. The ramp helpers write only slots 1 to 512, so slot 0 keeps
        /// what Stop last put there, 0 when no limits are set.
        /// </summary>
        private byte[] _buffer = new byte[513];

        /// <summary>
        /// Starts true and is polled by both CommunicateDmx and alternateColors; setDMX(false) is
        /// the only way alternateColors stops.
        /// </summary>
        private bool sendDMX = true;

        public void setDMX(bool value)
        {
            sendDMX = value;
        }

        /// <summary>
        /// Ramps the selected slots from 0 to 240 in steps of 10, one step every 50 ms, then sets
        /// them to 255 and holds for 4 s; the next call overwrites them rather than ramping them
        /// down.
        /// </summary>
        private void upAndDownRoutine(int Condition, bool seconCondition)
        {
            for (int i = 0; i < 250; i += 10)
            {
                setTrackbarsWithCondition(Condition, (byte)i, seconCondition);
                System.Threading.Thread.Sleep(50);
            }

            setTrackbarsWithCondition(Condition, 255, seconCondition);
            System.Threading.Thread.Sleep(4000);
        }

        /// <summary>
        /// A slot in 1 to 512 gets value when its index modulo 3 equals Condition, or whenever
        /// secondCondition is true, otherwise 0. Condition 1 selects 1, 4 … 511, Condition 2
        /// selects 2, 5 … 512 and Condition 0 selects 3, 6 … 510.
        /// </summary>
        private void setTrackbarsWithCondition(int Condition, byte value, bool secondCondition)
        {
            for (int i = 1; i < _buffer.Length; i++)
            {
                if ((i % 3) == Condition || secondCondition)
                    _buffer[i] = value;
                else
                    _buffer[i] = 0;
            }
        }

        /// <summary>
        /// Sends a final minimum frame, waits, then closes; the frame only goes out while Connected
        /// is still true, as FTDI_SendData refuses otherwise.
        /// </summary>
        [HandleProcessCorruptedStateExceptions]
        public virtual void Stop()
        {
            // Turn off all lights 
            byte min = 0;
            // Respect the minimum
            for (int i = 0; i < _buffer.Length; i++)
            {
                // min only rises, so each slot gets the largest Limits.Min value seen up to its
                // index. When Limits is null the lifted comparison with null is false and every
                // slot, slot 0 included, becomes 0.
                if (min < Limits?.Min[i])
                    min = Limits.Min[i];
                _buffer[i] = min;
            }

            // Send the last _buffer with _buffer[0] as 0; the sending loop has ended, so it is sent
            // here.
            NewData = true;
            FTDI_SendData(_handle, SetDmxTxMode, _buffer, ref Status);
            // The wait gives the final all-minimum frame time to go out before the port closes.
            System.Threading.Thread.Sleep(500);
            FTDI_ClosePort();
            FT_Close(_handle);
            Connected = false;
            Done = true;
        }
#endregion

        #region C# ENTTEC COMMUNICATION FUCTIONS

        /// <summary>
        ///     Send Data to Enttec
        /// </summary>
        /// <param name="handle">Driver identifier</param>
        /// <param name="label">Identifier of the DMX message</param>
        /// <param name="data">Data to send</param>
        /// <param name="status">Driver status</param>
        /// <returns>TRUE if sending was successful</returns>
        protected virtual bool FTDI_SendData(uint handle, int label, byte[] data, ref FtStatus status)
        {
            // Returns false without touching status when not connected or when fewer bytes than
            // the packet were written, so the caller's status keeps its earlier value in those
            // cases.
            if (!Connected)
            {
                return false;
            }

            // Example: a 513-byte buffer with label 6 gives header 126, 6, 1, 2, since 513 is
            // 0x0201, and a packet of 4 + 513 + 1 = 518 bytes.
            var dmxHeader = GetProHeader(label, data.Length);

            var dmxEndCode = new[] { DmxEndCode };

            //Marker for packet array
            var packet = dmxHeader.Concat(data).Concat(dmxEndCode).ToArray();

            if (Write(handle, packet, packet.Length) != packet.Length)
            {
                return false;
            }

            // Write stores its result in the Status field, which is handed back to the caller.
            status = Status;
            return status == FtStatus.FtOk;
        }

        /// <summary>
        ///     Writes a byte[] to the serial port.
        /// </summary>
        /// <param name="handle">Driver identifier</param>
        /// <param name="data">DMX data</param>
        /// <param name="length">Length of the data packet</param>
        /// <returns>Length of the data packet</returns>
        protected int Write(uint handle, byte[] data, int length)
        {
            // The unmanaged copy is freed right after FT_Write, before the status is checked, so
            // neither path keeps it. length must not exceed data.Length, or Marshal.Copy throws.
            var ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(length);
            System.Runtime.InteropServices.Marshal.Copy(data, 0, ptr, length);
            uint written = 0;

            Status = FT_Write(handle, ptr, (uint)length, ref written);
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);

            // On a driver error the class switches itself off: with Connected false every later
            // send and receive returns false, and the 0 returned makes FTDI_SendData see a short
            // write.
            if (Status != FtStatus.FtOk)
            {
                Done = true;
                Connected = false;
                return 0;
            }

            return (int)written;
        }

        /// <summary>
        ///     Build the DmxPro header that includes the label and size of the packet
        /// </summary>
        /// <param name="label">DMX data</param>
        /// <param name="length">Length of the data packet</param>
        /// <returns>Array of bytes that's the protocol header</returns>
        protected byte[] GetProHeader(int label, int length)
        {
            // The length goes low byte first, and the byte casts keep only 16 bits. Example: label
            // 3 with a 2-byte payload gives 126, 3, 2, 0.
            return new[] { DmxStartCode, (byte)label, (byte)(length & LowByteMask), (byte)(length >> Bits8) };
        }

        /// <summary>
        ///     Open and initialize the device
        /// </summary>
        /// <param name="deviceNum">Number of attached widgets</param>
        /// <param name="status">Driver status</param>
        /// <returns>TRUE if device is open</returns>
        protected virtual bool FTDI_OpenDevice(int deviceNum, ref FtStatus status)
        {
            uint driverVersion = 0;
            byte latencyTimer = 0;

            StartCounter++;
            Console.WriteLine("\n------ D2XX ------- Opening [Device {0}] ------ Try {1}", deviceNum, StartCounter);

            try
            {
                // A failed open returns false at once and CommunicateDmx retries.
                status = FT_Open((uint)deviceNum, ref _handle);
                if (status != FtStatus.FtOk)
                {
                    return false;
                }

                // Set before the handshake because FTDI_SendData and FTDI_ReceiveData refuse to
                // work while Connected is false.
                Connected = true;

                status = FT_GetDriverVersion(_handle, ref driverVersion);
                if (status == FtStatus.FtOk)
                {
                    // The version word packs major, minor and micro into bytes 2, 1 and 0; for
                    // example 0x00020812 prints as 02.08.12.
                    var d2xxMajor = (driverVersion >> 16) & 0xFF;
                    var d2xxMinor = (driverVersion >> 8) & 0xFF;
                    var d2xxMicro = driverVersion & 0xFF;
                    Console.WriteLine("D2XX Driver Version:: {0:x2}.{1:x2}.{2:x2}", d2xxMajor, d2xxMinor, d2xxMicro);
                }
                else
                {
                    Console.WriteLine("Unable to Get D2XX Driver Version");
                }

                status = FT_GetLatencyTimer(_handle, ref latencyTimer);
                if (status == FtStatus.FtOk)
                {
                    Console.WriteLine("Latency Timer:: {0} ", latencyTimer);
                }
                else
                {
                    Console.WriteLine("Unable to Get Latency Timer");
                }

                // Read timeout 120 ms and write timeout 100 ms, so a reply that never arrives
                // makes FT_Read return 0 bytes, which FTDI_ReceiveData treats as failure. Both
                // buffers are purged so stale bytes do not mix into the handshake.
                FT_SetTimeouts(_handle, 120, 100);
                FT_Purge(_handle, PurgeRx);

                Console.WriteLine("Sending GET_WIDGET_PARAMS packet... ");
                FT_Purge(_handle, PurgeTx);

                // The packet sent is 126, 3, 2, 0, then two zero bytes and the end code 231.
                if (!FTDI_SendData(_handle, GetWidgetParams, new byte[2], ref status))
                {
                    return false;
                }

                Console.WriteLine("PRO Connected Succesfully");
                Console.WriteLine("Waiting for GET_WIDGET_PARAMS_REPLY packet... ");
                //Getting the User Params

                DmxusbproParamsType paramsPro =
                    new DmxusbproParamsType();
                // One byte per struct field; FTDI_ReceiveData copies only this many bytes of the
                // reply payload.
                var m_rxmes = new byte[System.Runtime.InteropServices.Marshal.SizeOf(paramsPro)];
                // Two reads at most; after the second failure the handle is closed and false
                // returned, so CommunicateDmx tries the open again.
                if (FTDI_ReceiveData(_handle, GetWidgetParamsReply, m_rxmes))
                {
                    paramsPro.UserSizeLsb = m_rxmes[0];
                    paramsPro.UserSizeMsb = m_rxmes[1];
                    paramsPro.BreakTime = m_rxmes[2];
                    paramsPro.MaBTime = m_rxmes[3];
                    paramsPro.RefreshRate = m_rxmes[4];
                    Console.WriteLine("GET WIDGET REPLY Received ... ");
                }
                else
                {
                    //Added To receive the Response More times
                    if (FTDI_ReceiveData(_handle, GetWidgetParamsReply, m_rxmes))
                    {
                        paramsPro.UserSizeLsb = m_rxmes[0];
                        paramsPro.UserSizeMsb = m_rxmes[1];
                        paramsPro.BreakTime = m_rxmes[2];
                        paramsPro.MaBTime = m_rxmes[3];
                        paramsPro.RefreshRate = m_rxmes[4];
                    }
                    else
                    {
                        FTDI_ClosePort();
                        return false;
                    }
                }

                // The printed firmware version is taken from the first two reply bytes, the same
                // ones stored in UserSizeLsb and UserSizeMsb.
                int firmwareVersionMS = paramsPro.UserSizeMsb;
                int firmwareVersionLS = paramsPro.UserSizeLsb;

                /* Get the Widget S/N */
                FTDI_SendData(_handle, GetWidgetSn, new byte[2], ref status);
                // A failed serial-number exchange does not stop the open; only the status from its
                // send can reach CommunicateDmx.
                var serialNumberofWidget = new byte[4];
                FTDI_ReceiveData(_handle, GetWidgetSn, serialNumberofWidget);
                Console.WriteLine("-----------::PRO Connected [Information Follows]::------------");
                Console.WriteLine("FIRMWARE VERSION: {0}.{1}", firmwareVersionMS, firmwareVersionLS);

                //Break Time to Micro
                var breakTime = (int)(paramsPro.BreakTime * 10.67) + 100;
                // Example: a BreakTime byte of 9 gives (int)(9 × 10.67) + 100 = 96 + 100 = 196 µs;
                // the MAB time below uses the same factor without the 100.
                Console.WriteLine("BREAK TIME: {0} micro sec ", breakTime);

                //MAB Time to Micro
                var makTime = (int)(paramsPro.MaBTime * 10.67);
                Console.WriteLine("MAB TIME: {0} micro sec", makTime);

                Console.WriteLine("SEND REFRESH RATE: {0} packets/sec", paramsPro.RefreshRate);
                return true;
            }
            catch
            {
                // Any exception from the native calls, such as DllNotFoundException when the
                // driver DLL is absent, is reported as a failed open, which CommunicateDmx
                // retries.
                return false;
            }
        }
        /// <summary>
        ///     Retrieve data from Enttec
        /// </summary>
        /// <param name="handle">Driver identifier</param>
        /// <param name="label">Identifier of the DMX message</param>
        /// <param name="data">Data to receive</param>
        /// <returns>TRUE if receiving was successful</returns>
        private bool FTDI_ReceiveData(uint handle, int label, byte[] data)
        {
            // Parses one framed reply byte by byte: skip to a start code and read the label, and
            // while it is not the wanted label skip to the next start code and read again; then
            // read the length low byte first, the payload and the end code. Any single-byte read
            // that returns 0 bytes ends with false.
            if (!Connected)
            {
                return false;
            }

            var bytesRead = 0;
            // 600 bytes covers the largest accepted payload of 512 bytes.
            var temp = new byte[600];
            var recvDmxChar = new byte[1];
            recvDmxChar[0] = 0;

            while (recvDmxChar[0] != DmxStartCode)
            {
                Read(handle, recvDmxChar, OneByte, ref bytesRead);
                if (bytesRead == 0)
                {
                    return false;
                }
            }

            Read(handle, recvDmxChar, OneByte, ref bytesRead);
            if (bytesRead == 0)
            {
                return false;
            }

            while (recvDmxChar[0] != label)
            {
                while (recvDmxChar[0] != DmxStartCode)
                {
                    Read(handle, recvDmxChar, OneByte, ref bytesRead);
                    if (bytesRead == 0)
                    {
                        return false;
                    }
                }

                Read(handle, recvDmxChar, OneByte, ref bytesRead);
                if (bytesRead == 0)
                {
                    return false;
                }
            }

            Read(handle, recvDmxChar, OneByte, ref bytesRead);
            if (bytesRead == 0)
            {
                return false;
            }

            // Example: length bytes 5 and 0 give 5; bytes 0 and 2 give 512, the largest accepted.
            var length = (uint)recvDmxChar[0];

            if (Read(handle, recvDmxChar, OneByte, ref bytesRead) != FtStatus.FtOk)
            {
                return false;
            }

            length += (uint)recvDmxChar[0] << Bits8;

            if (length > DmxPacketSize)
            {
                return false;
            }

            Read(handle, temp, (int)length, ref bytesRead);
            if (bytesRead != length)
            {
                return false;
            }

            Read(handle, recvDmxChar, OneByte, ref bytesRead);
            if (bytesRead == 0)
            {
                return false;
            }

            if (recvDmxChar[0] != DmxEndCode)
            {
                return false;
            }

            // Only data.Length bytes are copied, so the caller's buffer size decides how much
            // payload is kept; a shorter payload leaves the zeros of temp in the rest.
            Array.ConstrainedCopy(temp, 0, data, 0, data.Length);

            return true;
        }

        private void FTDI_ClosePort()
        {
            FT_Close(_handle);
        }

        /// <summary>
        ///     Read data.
        /// </summary>
        /// <param name="handle">Driver identifier</param>
        /// <param name="data">DMX buffer</param>
        /// <param name="length">DMX buffer</param>
        /// <param name="bytesRead">Number of bytes read</param>
        /// <returns>Driver status</returns>
        private FtStatus Read(uint handle, byte[] data, int length, ref int bytesRead)
        {
            // Returns the driver status and stores it in Status; bytesRead gets the count actually
            // received, or 0 on a driver error, in which case the buffer is freed before
            // returning.
            uint received = 0;

            //Other approach to the marshal
            var ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(length);
            Status = FT_Read(handle, ptr, (uint)length, ref received);

            if (Status != FtStatus.FtOk)
            {
                System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
                bytesRead = 0;
                return Status;
            }

            System.Runtime.InteropServices.Marshal.Copy(ptr, data, 0, length);
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr);
            bytesRead = (int)received;
            return FtStatus.FtOk;
        }
        #endregion
    }
}
