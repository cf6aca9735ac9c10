/*
 * Holds the integer codes this RDM tool sends and compares: the response types a GET or SET
 * reports, the NACK reason codes, and the parameter IDs that RDMfunctions passes as ParamID to
 * RDMGet and RDMSet. Every member is an int constant in one static class, so the values are fixed
 * at compile time and no state is shared. Standard parameter IDs sit next to device-specific ones,
 * which use values of 0xF0xx and a few small numbers.
 */
using System;

namespace DMX_
{
    static class Constants
    {
        #region Type RDM response
        #region Response Tyoe (GET Acces Media)
        /// <summary>
        /// These are compared with the responseType that RDMGet and RDMSet write back. The get and
        /// set helpers in RDMfunctions return that value to their callers.
        /// </summary>
        public const int ResponseTypeAck = 0x00;
        public const int ResponseTypeAckTimer = 0x01;
        public const int ResponseTypeNackReason = 0x02;
        public const int ResponseTypeAckOverflow = 0x03;
        #endregion //Response Tyoe (GET Acces Media)
        #region Nack Reason
        /// <summary>
        /// In the RDM standard, a reply whose type is ResponseTypeNackReason carries one of these
        /// codes in its two bytes of parameter data.
        /// </summary>
        public const int NrUnknownPid = 0x0000;
        public const int NrFormatError = 0x0001;
        public const int NrHardwareFault = 0x0002;
        public const int NrProxyReject = 0x0003;
        public const int NrWriteProtect = 0x0004;
        public const int NrUnsupportedCommandClass = 0x0005;
        public const int NrDataOutOfRange = 0x0006;
        public const int NrBufferFull = 0x0007;
        public const int NrPacketSizeUnsupported = 0x0008;
        public const int NrSubDeviceOutOfRange = 0x0009;
        #endregion //Nack Reason


        #endregion //Type RDM responses

        #region RDM Message ID

        public const int QueuedMessage = 0x0020;
        public const int StatusMessages = 0x0030;
        public const int StatusIdDescription = 0x0031;
        public const int ClearStatusId = 0x0032;
        public const int SubDeviceStatusReportThreshold = 0x0033;
        public const int SupportedParameters = 0x0050;
        public const int ParameterDescription = 0x0051;
        /// <summary>
        /// This is the standard's root sub-device number, not a parameter ID. RDMfunctions passes
        /// sub-device 0 as a literal and does not use it.
        /// </summary>
        public const int RootDevice = 0x0000;
        public const int ResetDevice = 0x1001;
        public const int IdentifyDevice = 0x1000;
        public const int PowerState = 0x1010;
        public const int DmxPersonality = 0x00E0;
        public const int DmxPersonalityDescription = 0x00E1;
        public const int DmxStartAddress = 0x00F0;
        public const int DeviceHours = 0x0400;
        public const int LampHours = 0x0401;
        public const int LampStrikes = 0x0402;
        public const int LampState = 0x0403;
        public const int LampOnMode = 0x0404;
        public const int DevicePowerCycles = 0x0405;
        public const int RealTimeClock = 0x0603;
        public const int DisplayInvert = 0x0500;
        public const int DisplayLevel = 0x0501;
        public const int PanInvert = 0x0600;
        public const int TiltInvert = 0x0601;
        public const int PanTiltSwap = 0x0602;
        public const int SensorDefinition = 0x0200;
        public const int SensorValue = 0x0201;
        public const int RecordSensors = 0x0202;
        public const int DeviceLabel = 0x0082;
        public const int ManufacturerLabel = 0x0081;
        public const int DeviceModelDescription = 0x0080;
        public const int ProductDetailIdList = 0x0070;
        public const int DeviceInfo = 0x0060;
        public const int SoftwareVersionLabel = 0x00C0;
        public const int BootVersionSoftwareId = 0x00C1;
        public const int BootSoftwareVersionLabel = 0x00C2;
        public const int SlotInfo = 0x0120;
        public const int SlotDescription = 0x0121;
        public const int DefaultSlotValue = 0x0122;
        public const int CapturePreset = 0x1030;
        public const int PresetPlayback = 0x1031;
        public const int DiscResponseLabel = 0x0019;
        public const int ResponseLabel = 0x001D;
        public const int FactoryDefaults = 0x0090;
        /// <summary>
        /// This is written in decimal, unlike its neighbours. It equals 0xFFDE.
        /// </summary>
        public const int bootInfo = 65502;

        //ERal concrete
        public const int addressing = 0x0B;
        /// <summary>
        /// This has the same value as addressing, 0x0B, so the two cannot both be case labels in
        /// one switch.
        /// </summary>
        public const int addressingSlow = 0x0B;
        /// <summary>
        /// SendPage passes this same value as the literal 0xF0CB rather than through this constant.
        /// </summary>
        public const int EralWriteEE = 0xF0CB;
        public const int dmxRepeater = 0x09;
        public const int LanguageCapabilities = 0x00A0;
        public const int Language = 0x00B0;
        public const int SelfTestDescription = 0x1021;
        public const int PerformSelftest = 0x1020;
        #endregion //RDM paramater ID message

    }//Constants
}
