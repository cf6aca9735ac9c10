/*
 * Holds the numeric codes and text shared by the RDM (ANSI E1.20 and E1.37-1) and DMX code of the
 * program. It has no methods and no state. Other code builds and reads packets by copying these
 * values into byte fields and comparing received fields against them, so a value here must match
 * what the device on the other end uses. Most groups follow a numbering pattern worth keeping when
 * adding entries: a high byte for the group and a low byte for the item, or a response code one
 * above its request. The device-specific part near the end pairs numeric IDs with the text strings
 * reported for them.
 */
using System.Linq;

namespace DMX_
{
    /// <summary>
    /// Declared without an access modifier, so the class is internal to its assembly. Every member
    /// is a const, and the compiler copies a const's value into each place that uses it. Changing a
    /// value here takes effect only where the using code is rebuilt.
    /// </summary>
    class Definitions
    {
        /**************************************
         * RDM packet - byte index definitions *
         **************************************/
        public const int E120_PROTOCOL_VERSION = 0x0100;   /* version 1.00 */
        /// <summary>
        /// First byte of every RDM packet, 0xCC. A receiver checks it to tell RDM frames from
        /// frames with other start codes.
        /// </summary>
        public const int E120_SC_RDM = 0xCC;   /* RDM Mesage */

        /// <summary>
        /// Second byte, the sub start code, which follows E120_SC_RDM.
        /// </summary>
        public const int E120_SC_SUB_MESSAGE = 0x01;   /* The first (or only) response message. */
                                    /* Multiple messages may be linked to provide longer responses. */



        public const long E120_BROADCAST_ALL_DEVICES_ID = (0xFFFFFFFFFFFF);
        /// <summary>
        /// RDM UIDs are 48 bits: a 16-bit manufacturer field in the top two bytes and a 32-bit
        /// device field below it. The value above is all ones in both parts and reaches every
        /// device. This one keeps a fixed manufacturer field and sets only the device part to ones,
        /// so it reaches every device of that one manufacturer. Both need long, because
        /// 0xFFFFFFFFFFFF is 281474976710655, far above int.MaxValue of 2147483647. Split a UID
        /// with (uid &gt;&gt; 32) &amp; 0xFFFF for the manufacturer field and uid &amp; 0xFFFFFFFF
        /// for the device field.
        /// </summary>
        public const long ALL_DEVICES_ID = (0x4553FFFFFFFF);
        /// <summary>
        /// Sub-device field value that addresses all sub-devices at once. It is the largest 16-bit
        /// value, so no real sub-device index can take it.
        /// </summary>
        public const int E120_SUB_DEVICE_ALL_CALL = (0xFFFF);





        /** E120_COMMAND_CLASS, valid values */
        public const int E120_DISCOVERY_COMMAND = (0x10);
        /// <summary>
        /// Each response class is its request class plus one. For example, GET 0x20 becomes 0x21. A
        /// handler can form the reply class as request + 1 and can test (value &amp; 1) to tell a
        /// response from a request.
        /// </summary>
        public const int E120_DISCOVERY_COMMAND_RESPONSE = (0x11);
        public const int E120_GET_COMMAND = (0x20);
        public const int E120_GET_COMMAND_RESPONSE = (0x21);
        public const int E120_SET_COMMAND = (0x30);
        public const int E120_SET_COMMAND_RESPONSE = (0x31);

        /** Response type definitions. Used E120_RESPONSE_TYPE field. */
        public const int E120_RESPONSE_TYPE_ACK = (0x00);
        /// <summary>
        /// A response type of ACK_TIMER or ACK_OVERFLOW means the data is not yet complete. A
        /// controller must then poll again, or read further messages, before it has the full reply.
        /// </summary>
        public const int E120_RESPONSE_TYPE_ACK_TIMER = (0x01);
        public const int E120_RESPONSE_TYPE_NACK_REASON = (0x02);
        public const int E120_RESPONSE_TYPE_ACK_OVERFLOW = (0x03);

        /** Command discovery sub command definitions */
        public const int E120_DISC_UNIQUE_BRANCH = (0x0001);
        /// <summary>
        /// These are sent in the parameter ID field together with E120_DISCOVERY_COMMAND, not with
        /// GET or SET. Their values 1–3 overlap nothing else because the command class tells them
        /// apart.
        /// </summary>
        public const int E120_DISC_MUTE = (0x0002);
        public const int E120_DISC_UN_MUTE = (0x0003);

        /** Mandatory message parameter PID definitions */
        public const int E120_PROXIED_DEVICES = (0x0010);
        /// <summary>
        /// Parameter IDs are 16-bit. The E1.20 and E1.37-1 IDs below share one numbering space
        /// without overlap. A packet writes them high byte first: 0x0011 goes out as 0x00, 0x11.
        /// </summary>
        public const int E120_PROXIED_DEVICE_COUNT = (0x0011);

        public const int E120_COMMS_STATUS = (0x0015);
        public const int E120_QUEUED_MESSAGE = (0x0020);
        public const int E120_STATUS_MESSAGES = (0x0030);
        public const int E120_STATUS_ID_DESCRIPTION = (0x0031);
        public const int E120_CLEAR_STATUS_ID = (0x0032);
        public const int E120_SUB_DEVICE_STATUS_REPORT_THRESHOLD = (0x0033);

        /// <summary>
        /// A device answers SUPPORTED_PARAMETERS with a list of the PIDs it handles, 2 bytes each.
        /// PARAMETER_DESCRIPTION then describes any manufacturer-specific PID from that list.
        /// </summary>
        public const int E120_SUPPORTED_PARAMETERS = (0x0050);
        public const int E120_PARAMETER_DESCRIPTION = (0x0051);

        /// <summary>
        /// The DEVICE_INFO reply carries several of the device-specific values further down, such
        /// as model ID, product category and software version.
        /// </summary>
        public const int E120_DEVICE_INFO = (0x0060);
        public const int E120_PRODUCT_DETAIL_ID_LIST = (0x0070);
        public const int E120_DEVICE_MODEL_DESCRIPTION = (0x0080);
        public const int E120_MANUFACTURER_LABEL = (0x0081);
        public const int E120_DEVICE_LABEL = (0x0082);
        public const int E120_FACTORY_DEFAULTS = (0x0090);

        public const int E120_LANGUAGE_CAPABILITIES = (0x00A0);
        public const int E120_LANGUAGE = (0x00B0);

        public const int E120_SOFTWARE_VERSION_LABEL = (0x00C0);
        public const int E120_BOOT_SOFTWARE_VERSION_ID = (0x00C1);
        public const int E120_BOOT_SOFTWARE_VERSION_LABEL = (0x00C2);

        public const int E120_DMX_PERSONALITY = (0x00E0);
        public const int E120_DMX_PERSONALITY_DESCRIPTION = (0x00E1);

        /// <summary>
        /// Valid start addresses run from 1 to MAX_DMX_START_ADDRESS. A device using N slots at
        /// address A needs A + N - 1 ≤ 512. Six slots at 507 end at 512 and fit, while 508 would
        /// need slot 513.
        /// </summary>
        public const int E120_DMX_START_ADDRESS = (0x00F0);

        public const int E120_SLOT_INFO = (0x0120);
        public const int E120_SLOT_DESCRIPTION = (0x0121);
        public const int E120_DEFAULT_SLOT_VALUE = (0x0122);

        /// <summary>
        /// E1.37-1 IDs sit in gaps of the E1.20 numbering, for example 0x0140 after SLOT_INFO's
        /// 0x0120 block. A single lookup keyed by PID can hold both sets.
        /// </summary>
        public const int E137_1_DMX_BLOCK_ADDRESS = (0x0140);
        public const int E137_1_DMX_FAIL_MODE = (0x0141);
        public const int E137_1_DMX_STARTUP_MODE = (0x0142);

        public const int E120_SENSOR_DEFINITION = (0x0200);
        /// <summary>
        /// A GET of SENSOR_VALUE names the sensor by index. The sensor's type, unit and prefix come
        /// from SENSOR_DEFINITION, using the E120_SENS_, E120_UNITS_ and E120_PREFIX_ codes below.
        /// </summary>
        public const int E120_SENSOR_VALUE = (0x0201);
        public const int E120_RECORD_SENSORS = (0x0202);

        public const int E137_1_DIMMER_INFO = (0x0340);
        public const int E137_1_MINIMUM_LEVEL = (0x0341);
        public const int E137_1_MAXIMUM_LEVEL = (0x0342);
        public const int E137_1_CURVE = (0x0343);
        public const int E137_1_CURVE_DESCRIPTION = (0x0344);
        public const int E137_1_OUTPUT_RESPONSE_TIME = (0x0345);
        public const int E137_1_OUTPUT_RESPONSE_TIME_DESCRIPTION = (0x0346);
        public const int E137_1_MODULATION_FREQUENCY = (0x0347);
        public const int E137_1_MODULATION_FREQUENCY_DESCRIPTION = (0x0348);

        public const int E120_DEVICE_HOURS = (0x0400);
        public const int E120_LAMP_HOURS = (0x0401);
        public const int E120_LAMP_STRIKES = (0x0402);
        public const int E120_LAMP_STATE = (0x0403);
        public const int E120_LAMP_ON_MODE = (0x0404);
        public const int E120_DEVICE_POWER_CYCLES = (0x0405);

        public const int E137_1_BURN_IN = (0x0440);

        public const int E120_DISPLAY_INVERT = (0x0500);
        public const int E120_DISPLAY_LEVEL = (0x0501);

        public const int E120_PAN_INVERT = (0x0600);
        public const int E120_TILT_INVERT = (0x0601);
        public const int E120_PAN_TILT_SWAP = (0x0602);
        public const int E120_REAL_TIME_CLOCK = (0x0603);

        public const int E137_1_LOCK_PIN = (0x0640);
        public const int E137_1_LOCK_STATE = (0x0641);
        public const int E137_1_LOCK_STATE_DESCRIPTION = (0x0642);

        public const int E120_IDENTIFY_DEVICE = (0x1000);
        public const int E120_RESET_DEVICE = (0x1001);
        public const int E120_POWER_STATE = (0x1010);
        public const int E120_PERFORM_SELFTEST = (0x1020);
        public const int E120_SELF_TEST_DESCRIPTION = (0x1021);
        public const int E120_CAPTURE_PRESET = (0x1030);
        public const int E120_PRESET_PLAYBACK = (0x1031);

        public const int E137_1_IDENTIFY_MODE = (0x1040);
        public const int E137_1_PRESET_INFO = (0x1041);
        public const int E137_1_PRESET_STATUS = (0x1042);
        public const int E137_1_PRESET_MERGEMODE = (0x1043);
        public const int E137_1_POWER_ON_SELF_TEST = (0x1044);



        /* custom PID pixel steps 2015 */
        public const int FENSAZO_PIX_PER_LED = (32768);
        /// <summary>
        /// Written in decimal, these run from 0x8000 to 0x8005. That is the start of the E1.20
        /// manufacturer-specific PID range (0x8000–0xFFDF), so they cannot collide with the
        /// standard IDs above. The PARAM8000_DESC to PARAM8005_DESC strings further down give their
        /// text in the same order.
        /// </summary>
        public const int FENSAZO_PIX_NUMBER = (32769);
        public const int FENSAZO_GAMMA_ON = (32770);
        public const int FENSAZO_t_UP_LIM = (32771);
        public const int FENSAZO_t_DW_LIM = (32772);
        public const int FENSAZO_stepsize = (32773);

        /// <summary>
        /// 0xFFDF is 65503, the highest PID in the manufacturer-specific range.
        /// </summary>
        public const int FensazoBootRequest = (0xFFDF);
        /*****************************************
         *	Queued Message Get Command definitions
         * ***************************************/

        public const int E120QueuedMessage = 0x0020;


        public const int FENSAZO_MAGIC_CODE = (0xF0CA);

        /* Device Control Field definitions */
        public const int E120_CONTROL_PROXIED_DEVICE = (0x0008);
        /// <summary>
        /// Together with 0x0008 above, each of these four control values is a single bit. A device
        /// control field holds any mix of them: 0x0004 | 0x0002 gives 0x0006. Each is tested with
        /// (field &amp; flag) != 0.
        /// </summary>
        public const int E120_CONTROL_BOOT_LOADER = (0x0004);
        public const int E120_CONTROL_SUB_DEVICE = (0x0002);
        public const int E120_CONTROL_MANAGED_PROXY = (0x0001);
        /// <summary>
        /// From here the values are status types, not control bits. They are compared with ==, and
        /// GET_LAST_MESSAGE (0x0001) is the value a controller puts in a status request.
        /// </summary>
        public const int E120_STATUS_NONE = (0x0000);
        public const int E120_STATUS_GET_LAST_MESSAGE = (0x0001);
        public const int E120_STATUS_ADVISORY = (0x0002);
        public const int E120_STATUS_WARNING = (0x0003);
        public const int E120_STATUS_ERROR = (0x0004);
        /// <summary>
        /// Each cleared status is its base status plus 0x10: ADVISORY 0x02 becomes 0x12, WARNING
        /// 0x03 becomes 0x13, ERROR 0x04 becomes 0x14. So (type &amp; 0x0F) gives the base level of
        /// either form.
        /// </summary>
        public const int E120_STATUS_ADVISORY_CLEARED = (0x0012);
        public const int E120_STATUS_WARNING_CLEARED = (0x0013);
        public const int E120_STATUS_ERROR_CLEARED = (0x0014);





        /****************************************
         *	Device Info: Product Category Coarse definitions
         * ***************************************/
        public const int E120_PRODUCT_CATEGORY_NOT_DECLARED = (0x0000);

        /// <summary>
        /// Product categories put the coarse group in the high byte and the fine type in the low
        /// byte. A low byte of 0xFF is the group's "other". For example, 0x0102 has coarse group
        /// 0x01 (fixture) and fine type 0x02 (moving yoke). value &amp; 0xFF00 gives the coarse
        /// code 0x0100.
        /// </summary>
        public const int E120_PRODUCT_CATEGORY_FIXTURE = (0x0100);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_FIXED = (0x0101);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_MOVING_YOKE = (0x0102);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_MOVING_MIRROR = (0x0103);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_OTHER = (0x01FF);

        public const int E120_PRODUCT_CATEGORY_FIXTURE_ACCESSORY = (0x0200);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_ACCESSORY_COLOR = (0x0201);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_ACCESSORY_YOKE = (0x0202);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_ACCESSORY_MIRROR = (0x0203);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_ACCESSORY_EFFECT = (0x0204);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_ACCESSORY_BEAM = (0x0205);
        public const int E120_PRODUCT_CATEGORY_FIXTURE_ACCESSORY_OTHER = (0x02FF);

        public const int E120_PRODUCT_CATEGORY_PROJECTOR = (0x0300);
        public const int E120_PRODUCT_CATEGORY_PROJECTOR_FIXED = (0x0301);
        public const int E120_PRODUCT_CATEGORY_PROJECTOR_MOVING_YOKE = (0x0302);
        public const int E120_PRODUCT_CATEGORY_PROJECTOR_MOVING_MIRROR = (0x0303);
        public const int E120_PRODUCT_CATEGORY_PROJECTOR_OTHER = (0x03FF);

        public const int E120_PRODUCT_CATEGORY_ATMOSPHERIC = (0x0400);
        public const int E120_PRODUCT_CATEGORY_ATMOSPHERIC_EFFECT = (0x0401);
        public const int E120_PRODUCT_CATEGORY_ATMOSPHERIC_PYRO = (0x0402);
        public const int E120_PRODUCT_CATEGORY_ATMOSPHERIC_OTHER = (0x04FF);

        public const int E120_PRODUCT_CATEGORY_DIMMER = (0x0500);
        public const int E120_PRODUCT_CATEGORY_DIMMER_AC_INCANDESCENT = (0x0501);
        public const int E120_PRODUCT_CATEGORY_DIMMER_AC_FLUORESCENT = (0x0502);
        public const int E120_PRODUCT_CATEGORY_DIMMER_AC_COLDCATHODE = (0x0503);
        public const int E120_PRODUCT_CATEGORY_DIMMER_AC_NONDIM = (0x0504);
        public const int E120_PRODUCT_CATEGORY_DIMMER_AC_ELV = (0x0505);
        public const int E120_PRODUCT_CATEGORY_DIMMER_AC_OTHER = (0x0506);
        public const int E120_PRODUCT_CATEGORY_DIMMER_DC_LEVEL = (0x0507);
        public const int E120_PRODUCT_CATEGORY_DIMMER_DC_PWM = (0x0508);
        public const int E120_PRODUCT_CATEGORY_DIMMER_CS_LED = (0x0509);
        public const int E120_PRODUCT_CATEGORY_DIMMER_OTHER = (0x05FF);

        public const int E120_PRODUCT_CATEGORY_POWER = (0x0600);
        public const int E120_PRODUCT_CATEGORY_POWER_CONTROL = (0x0601);
        public const int E120_PRODUCT_CATEGORY_POWER_SOURCE = (0x0602);
        public const int E120_PRODUCT_CATEGORY_POWER_OTHER = (0x06FF);

        public const int E120_PRODUCT_CATEGORY_SCENIC = (0x0700);
        public const int E120_PRODUCT_CATEGORY_SCENIC_DRIVE = (0x0701);
        public const int E120_PRODUCT_CATEGORY_SCENIC_OTHER = (0x07FF);

        public const int E120_PRODUCT_CATEGORY_DATA = (0x0800);
        public const int E120_PRODUCT_CATEGORY_DATA_DISTRIBUTION = (0x0801);
        public const int E120_PRODUCT_CATEGORY_DATA_CONVERSION = (0x0802);
        public const int E120_PRODUCT_CATEGORY_DATA_OTHER = (0x08FF);

        public const int E120_PRODUCT_CATEGORY_AV = (0x0900);
        public const int E120_PRODUCT_CATEGORY_AV_AUDIO = (0x0901);
        public const int E120_PRODUCT_CATEGORY_AV_VIDEO = (0x0902);
        public const int E120_PRODUCT_CATEGORY_AV_OTHER = (0x09FF);

        public const int E120_PRODUCT_CATEGORY_MONITOR = (0x0A00);
        public const int E120_PRODUCT_CATEGORY_MONITOR_ACLINEPOWER = (0x0A01);
        public const int E120_PRODUCT_CATEGORY_MONITOR_DCPOWER = (0x0A02);
        public const int E120_PRODUCT_CATEGORY_MONITOR_ENVIRONMENTAL = (0x0A03);
        public const int E120_PRODUCT_CATEGORY_MONITOR_OTHER = (0x0AFF);

        /// <summary>
        /// The groups jump from 0x0A to 0x70 here, so code that loops over coarse groups cannot
        /// assume they run one after another.
        /// </summary>
        public const int E120_PRODUCT_CATEGORY_CONTROL = (0x7000);
        public const int E120_PRODUCT_CATEGORY_CONTROL_CONTROLLER = (0x7001);
        public const int E120_PRODUCT_CATEGORY_CONTROL_BACKUPDEVICE = (0x7002);
        public const int E120_PRODUCT_CATEGORY_CONTROL_OTHER = (0x70FF);

        public const int E120_PRODUCT_CATEGORY_TEST = (0x7100);
        public const int E120_PRODUCT_CATEGORY_TEST_EQUIPMENT = (0x7101);
        public const int E120_PRODUCT_CATEGORY_TEST_EQUIPMENT_OTHER = (0x71FF);


        /// <summary>
        /// 0x7FFF is the general "other" outside every group. Its high byte 0x7F is not a listed
        /// coarse group.
        /// </summary>
        public const int E120_PRODUCT_CATEGORY_OTHER = (0x7FFF);

        /****************************************
         *	Device Info: Product detail ID definitions
         * ***************************************/
        public const int E120_PRODUCT_DETAIL_NOT_DECLARED = (0x0000);

        /// <summary>
        /// Detail IDs use the same high-byte grouping as categories; here 0x00xx covers light
        /// sources and 0x01xx covers beam and colour hardware. PRODUCT_DETAIL_ID_LIST returns
        /// several 2-byte detail IDs from these values.
        /// </summary>
        public const int E120_PRODUCT_DETAIL_ARC = (0x0001);
        public const int E120_PRODUCT_DETAIL_METAL_HALIDE = (0x0002);
        public const int E120_PRODUCT_DETAIL_INCANDESCENT = (0x0003);
        public const int E120_PRODUCT_DETAIL_LED = (0x0004);
        public const int E120_PRODUCT_DETAIL_FLUROESCENT = (0x0005);
        public const int E120_PRODUCT_DETAIL_COLDCATHODE = (0x0006);
        public const int E120_PRODUCT_DETAIL_ELECTROLUMINESCENT = (0x0007);
        public const int E120_PRODUCT_DETAIL_LASER = (0x0008);
        public const int E120_PRODUCT_DETAIL_FLASHTUBE = (0x0009);

        public const int E120_PRODUCT_DETAIL_COLORSCROLLER = (0x0100);
        public const int E120_PRODUCT_DETAIL_COLORWHEEL = (0x0101);
        public const int E120_PRODUCT_DETAIL_COLORCHANGE = (0x0102);
        public const int E120_PRODUCT_DETAIL_IRIS_DOUSER = (0x0103);
        public const int E120_PRODUCT_DETAIL_DIMMING_SHUTTER = (0x0104);
        public const int E120_PRODUCT_DETAIL_PROFILE_SHUTTER = (0x0105);
        public const int E120_PRODUCT_DETAIL_BARNDOOR_SHUTTER = (0x0106);
        public const int E120_PRODUCT_DETAIL_EFFECTS_DISC = (0x0107);
        public const int E120_PRODUCT_DETAIL_GOBO_ROTATOR = (0x0108);

        public const int E120_PRODUCT_DETAIL_VIDEO = (0x0200);
        public const int E120_PRODUCT_DETAIL_SLIDE = (0x0201);
        public const int E120_PRODUCT_DETAIL_FILM = (0x0202);
        public const int E120_PRODUCT_DETAIL_OILWHEEL = (0x0203);
        public const int E120_PRODUCT_DETAIL_LCDGATE = (0x0204);

        public const int E120_PRODUCT_DETAIL_FOGGER_GLYCOL = (0x0300);
        public const int E120_PRODUCT_DETAIL_FOGGER_MINERALOIL = (0x0301);
        public const int E120_PRODUCT_DETAIL_FOGGER_WATER = (0x0302);
        public const int E120_PRODUCT_DETAIL_C02 = (0x0303);
        public const int E120_PRODUCT_DETAIL_LN2 = (0x0304);
        public const int E120_PRODUCT_DETAIL_BUBBLE = (0x0305);
        public const int E120_PRODUCT_DETAIL_FLAME_PROPANE = (0x0306);
        public const int E120_PRODUCT_DETAIL_FLAME_OTHER = (0x0307);
        public const int E120_PRODUCT_DETAIL_OLEFACTORY_STIMULATOR = (0x0308);
        public const int E120_PRODUCT_DETAIL_SNOW = (0x0309);
        public const int E120_PRODUCT_DETAIL_WATER_JET = (0x030A);
        public const int E120_PRODUCT_DETAIL_WIND = (0x030B);
        public const int E120_PRODUCT_DETAIL_CONFETTI = (0x030C);
        public const int E120_PRODUCT_DETAIL_HAZARD = (0x030D);

        public const int E120_PRODUCT_DETAIL_PHASE_CONTROL = (0x0400);
        public const int E120_PRODUCT_DETAIL_REVERSE_PHASE_CONTROL = (0x0401);
        public const int E120_PRODUCT_DETAIL_SINE = (0x0402);
        public const int E120_PRODUCT_DETAIL_PWM = (0x0403);
        public const int E120_PRODUCT_DETAIL_DC = (0x0404);
        public const int E120_PRODUCT_DETAIL_HFBALLAST = (0x0405);
        public const int E120_PRODUCT_DETAIL_HFHV_NEONBALLAST = (0x0406);
        public const int E120_PRODUCT_DETAIL_HFHV_EL = (0x0407);
        public const int E120_PRODUCT_DETAIL_MHR_BALLAST = (0x0408);
        public const int E120_PRODUCT_DETAIL_BITANGLE_MODULATION = (0x0409);
        public const int E120_PRODUCT_DETAIL_FREQUENCY_MODULATION = (0x040A);
        public const int E120_PRODUCT_DETAIL_HIGHFREQUENCY_12V = (0x040B);
        public const int E120_PRODUCT_DETAIL_RELAY_MECHANICAL = (0x040C);
        public const int E120_PRODUCT_DETAIL_RELAY_ELECTRONIC = (0x040D);
        public const int E120_PRODUCT_DETAIL_SWITCH_ELECTRONIC = (0x040E);
        public const int E120_PRODUCT_DETAIL_CONTACTOR = (0x040F);

        public const int E120_PRODUCT_DETAIL_MIRRORBALL_ROTATOR = (0x0500);
        public const int E120_PRODUCT_DETAIL_OTHER_ROTATOR = (0x0501);
        public const int E120_PRODUCT_DETAIL_KABUKI_DROP = (0x0502);
        public const int E120_PRODUCT_DETAIL_CURTAIN = (0x0503);
        public const int E120_PRODUCT_DETAIL_LINESET = (0x0504);
        public const int E120_PRODUCT_DETAIL_MOTOR_CONTROL = (0x0505);
        public const int E120_PRODUCT_DETAIL_DAMPER_CONTROL = (0x0506);

        public const int E120_PRODUCT_DETAIL_SPLITTER = (0x0600);
        public const int E120_PRODUCT_DETAIL_ETHERNET_NODE = (0x0601);
        public const int E120_PRODUCT_DETAIL_MERGE = (0x0602);
        public const int E120_PRODUCT_DETAIL_DATAPATCH = (0x0603);
        public const int E120_PRODUCT_DETAIL_WIRELESS_LINK = (0x0604);

        public const int E120_PRODUCT_DETAIL_PROTOCOL_CONVERTOR = (0x0701);
        public const int E120_PRODUCT_DETAIL_ANALOG_DEMULTIPLEX = (0x0702);
        public const int E120_PRODUCT_DETAIL_ANALOG_MULTIPLEX = (0x0703);
        public const int E120_PRODUCT_DETAIL_SWITCH_PANEL = (0x0704);

        public const int E120_PRODUCT_DETAIL_ROUTER = (0x0800);
        public const int E120_PRODUCT_DETAIL_FADER = (0x0801);
        public const int E120_PRODUCT_DETAIL_MIXER = (0x0802);

        public const int E120_PRODUCT_DETAIL_CHANGEOVER_MANUAL = (0x0900);
        public const int E120_PRODUCT_DETAIL_CHANGEOVER_AUTO = (0x0901);
        public const int E120_PRODUCT_DETAIL_TEST = (0x0902);

        public const int E120_PRODUCT_DETAIL_GFI_RCD = (0x0A00);
        public const int E120_PRODUCT_DETAIL_BATTERY = (0x0A01);
        public const int E120_PRODUCT_DETAIL_CONTROLLABLE_BREAKER = (0x0A02);

        public const int E120_PRODUCT_DETAIL_OTHER = (0x7FFF);


        /**************************************
         *	Preset Playback definitions
         * ***********************************/
        public const int E120_PRESET_PLAYBACK_OFF = (0x0000);
        /// <summary>
        /// OFF and ALL are the two special scene values; any value between 0x0001 and 0xFFFE
        /// selects one numbered scene.
        /// </summary>
        public const int E120_PRESET_PLAYBACK_ALL = (0xFFFF);

        /** Status definitions for Lamp State (E120_LAMP_STATE) */
        public const int E120_LAMP_OFF = (0x00);
        /// <summary>
        /// Lamp states are one byte. ERROR at 0x7F sits apart from 0x00–0x04, so a range check on
        /// 0–4 alone would miss it.
        /// </summary>
        public const int E120_LAMP_ON = (0x01);
        public const int E120_LAMP_STRIKE = (0x02);
        public const int E120_LAMP_STANDBY = (0x03);
        public const int E120_LAMP_NOT_PRESENT = (0x04);
        public const int E120_LAMP_ERROR = (0x7F);

        public const int E120_LAMP_ON_MODE_OFF = (0x00);
        /// <summary>
        /// Lamp-on modes are a separate one-byte enumeration from the lamp states above, and reuse
        /// the numbers 0–3 with different meanings.
        /// </summary>
        public const int E120_LAMP_ON_MODE_DMX = (0x01);
        public const int E120_LAMP_ON_MODE_ON = (0x02);
        public const int E120_LAMP_ON_MODE_AFTER_CAL = (0x03);

        /* Self Test Mode definitions */
        public const int E120_SELF_TEST_OFF = (0x00);
        /// <summary>
        /// Self-test numbers between OFF and ALL select single tests; 0xFF asks for all of them.
        /// </summary>
        public const int E120_SELF_TEST_ALL = (0xFF);

        /* Power State definitions */
        public const int E120_POWER_STATE_FULL_OFF = (0x00);
        public const int E120_POWER_STATE_SHUTDOWN = (0x01);
        public const int E120_POWER_STATE_STANDBY = (0x02);
        /// <summary>
        /// NORMAL is 0xFF rather than 0x03, so the power states do not form a plain 0..3 range.
        /// </summary>
        public const int E120_POWER_STATE_NORMAL = (0xFF);

        /** Sensor definitions */
        public const int E120_SENS_TEMPERATURE = (0x00);
        /// <summary>
        /// Sensor types are one byte. 0x00–0x20 are listed and 0x7F is "other", so a lookup table
        /// indexed by type must cover 0x7F as a separate case.
        /// </summary>
        public const int E120_SENS_VOLTAGE = (0x01);
        public const int E120_SENS_CURRENT = (0x02);
        public const int E120_SENS_FREQUENCY = (0x03);
        public const int E120_SENS_RESISTANCE = (0x04);
        public const int E120_SENS_POWER = (0x05);
        public const int E120_SENS_MASS = (0x06);
        public const int E120_SENS_LENGTH = (0x07);
        public const int E120_SENS_AREA = (0x08);
        public const int E120_SENS_VOLUME = (0x09);
        public const int E120_SENS_DENSITY = (0x0A);
        public const int E120_SENS_VELOCITY = (0x0B);
        public const int E120_SENS_ACCELERATION = (0x0C);
        public const int E120_SENS_FORCE = (0x0D);
        public const int E120_SENS_ENERGY = (0x0E);
        public const int E120_SENS_PRESSURE = (0x0F);
        public const int E120_SENS_TIME = (0x10);
        public const int E120_SENS_ANGLE = (0x11);
        public const int E120_SENS_POSITION_X = (0x12);
        public const int E120_SENS_POSITION_Y = (0x13);
        public const int E120_SENS_POSITION_Z = (0x14);
        public const int E120_SENS_ANGULAR_VELOCITY = (0x15);
        public const int E120_SENS_LUMINOUS_INTENSITY = (0x16);
        public const int E120_SENS_LUMINOUS_FLUX = (0x17);
        public const int E120_SENS_ILLUMINANCE = (0x18);
        public const int E120_SENS_CHROMINANCE_RED = (0x19);
        public const int E120_SENS_CHROMINANCE_GREEN = (0x1A);
        public const int E120_SENS_CHROMINANCE_BLUE = (0x1B);
        public const int E120_SENS_CONTACTS = (0x1C);
        public const int E120_SENS_MEMORY = (0x1D);
        public const int E120_SENS_ITEMS = (0x1E);
        public const int E120_SENS_HUMIDITY = (0x1F);
        public const int E120_SENS_COUNTER_16BIT = (0x20);
        public const int E120_SENS_OTHER = (0x7F);

        /** units definitions */
        public const int E120_UNITS_NONE = (0x00);
        /// <summary>
        /// Unit codes are one byte and sit in the sensor definition next to the sensor type and
        /// prefix. A reading is value × prefix × unit, for example a raw 25 with CENTIGRADE and no
        /// prefix is 25 °C.
        /// </summary>
        public const int E120_UNITS_CENTIGRADE = (0x01);
        public const int E120_UNITS_VOLTS_DC = (0x02);
        public const int E120_UNITS_VOLTS_AC_PEAK = (0x03);
        public const int E120_UNITS_VOLTS_AC_RMS = (0x04);
        public const int E120_UNITS_AMPERE_DC = (0x05);
        public const int E120_UNITS_AMPERE_AC_PEAK = (0x06);
        public const int E120_UNITS_AMPERE_AC_RMS = (0x07);
        public const int E120_UNITS_HERTZ = (0x08);
        public const int E120_UNITS_OHM = (0x09);
        public const int E120_UNITS_WATT = (0x0A);
        public const int E120_UNITS_KILOGRAM = (0x0B);
        public const int E120_UNITS_METERS = (0x0C);
        public const int E120_UNITS_METERS_SQUARED = (0x0D);
        public const int E120_UNITS_METERS_CUBED = (0x0E);
        public const int E120_UNITS_KILOGRAMMES_PER_METER_CUBED = (0x0F);
        public const int E120_UNITS_METERS_PER_SECOND = (0x10);
        public const int E120_UNITS_METERS_PER_SECOND_SQUARED = (0x11);
        public const int E120_UNITS_NEWTON = (0x12);
        public const int E120_UNITS_JOULE = (0x13);
        public const int E120_UNITS_PASCAL = (0x14);
        public const int E120_UNITS_SECOND = (0x15);
        public const int E120_UNITS_DEGREE = (0x16);
        public const int E120_UNITS_STERADIAN = (0x17);
        public const int E120_UNITS_CANDELA = (0x18);
        public const int E120_UNITS_LUMEN = (0x19);
        public const int E120_UNITS_LUX = (0x1A);
        public const int E120_UNITS_IRE = (0x1B);
        public const int E120_UNITS_BYTE = (0x1C);


        /** prefix definitions */
        public const int E120_PREFIX_NONE = (0x00);
        /// <summary>
        /// Fractional prefixes use 0x01–0x0A and multiplying ones use 0x11–0x1A, with bit 0x10 set.
        /// The low nibble pairs a fraction with its matching multiple: DECI 0x01 with DECA 0x11,
        /// MILLI 0x03 with KILO 0x13. The low nibble counts steps on the SI ladder, not powers of
        /// ten: MICRO 0x04 is 10^-6, not 10^-4.
        /// </summary>
        public const int E120_PREFIX_DECI = (0x01);
        public const int E120_PREFIX_CENTI = (0x02);
        public const int E120_PREFIX_MILLI = (0x03);
        public const int E120_PREFIX_MICRO = (0x04);
        public const int E120_PREFIX_NANO = (0x05);
        public const int E120_PREFIX_PICO = (0x06);
        public const int E120_PREFIX_FEMPTO = (0x07);
        public const int E120_PREFIX_ATTO = (0x08);
        public const int E120_PREFIX_ZEPTO = (0x09);
        public const int E120_PREFIX_YOCTO = (0x0A);
        public const int E120_PREFIX_DECA = (0x11);
        public const int E120_PREFIX_HECTO = (0x12);
        public const int E120_PREFIX_KILO = (0x13);
        public const int E120_PREFIX_MEGA = (0x14);
        public const int E120_PREFIX_GIGA = (0x15);
        public const int E120_PREFIX_TERRA = (0x16);
        public const int E120_PREFIX_PETA = (0x17);
        public const int E120_PREFIX_EXA = (0x18);
        public const int E120_PREFIX_ZETTA = (0x19);
        public const int E120_PREFIX_YOTTA = (0x1A);

        /** Data Size definitions */
        public const int E120_DS_NOT_DEFINED = (0x00);
        /// <summary>
        /// Data sizes tell a receiver how to decode a parameter value. WORD means 2 bytes and DWORD
        /// 4, with the most significant byte first, as elsewhere in RDM.
        /// </summary>
        public const int E120_DS_BIT_FIELD = (0x01);
        public const int E120_DS_ASCII = (0x02);
        public const int E120_DS_UNSIGNED_BYTE = (0x03);
        public const int E120_DS_SIGNED_BYTE = (0x04);
        public const int E120_DS_UNSIGNED_WORD = (0x05);
        public const int E120_DS_SIGNED_WORD = (0x06);
        public const int E120_DS_UNSIGNED_DWORD = (0x07);
        public const int E120_DS_SIGNED_DWORD = (0x08);

        /** Command Class definitions */
        public const int E120_CC_GET = (0x01);
        public const int E120_CC_SET = (0x02);
        /// <summary>
        /// GET_SET is GET | SET (0x01 | 0x02 = 0x03), so (cc &amp; E120_CC_SET) != 0 tests for set
        /// support in either form.
        /// </summary>
        public const int E120_CC_GET_SET = (0x03);

        /**************************************
         *	Nack Reason Codes
         **************************************/
        public const int E120_NR_UNKNOWN_PID = (0x0000);            /* Responder received message with undefined PID */
        /// <summary>
        /// NACK reasons are 16-bit and are sent as the data of a response whose type is
        /// E120_RESPONSE_TYPE_NACK_REASON.
        /// </summary>
        public const int E120_NR_FORMAT_ERROR = (0x0001);           /*	Message format error */
        public const int E120_NR_HARDWARE_FAULT = (0x0002);         /*	Responder has a hardware fault that prevents it from using the PID */
        public const int E120_NR_PROXY_REJECT = (0x0003);           /* Proxy reject */
        public const int E120_NR_WRITE_PROTECT = (0x0004);          /* Responder detected set attempt while in 'hardware write-protect mode' - no attempt to set the PID value was made */
        public const int E120_NR_UNSUPPORTED_COMMAND_CLASS = (0x0005);      /* Unsupported command class */
        public const int E120_NR_DATA_OUT_OF_RANGE = (0x0006);      /* Value out of allowable range */
        public const int E120_NR_BUFFER_FULL = (0x0007);            /* Queued message buffer full */
        public const int E120_NR_PACKET_SIZE_UNSUPPORTED = (0x0008);    /* Requested data doesn't fit in available space */
        public const int E120_NR_SUB_DEVICE_OUT_OF_RANGE = (0x0009);/* Subdevice out of range */
        public const int E120_NR_PROXY_BUFFER_FULL = (0x000A);      /* Proxy buffer full */


        /**************************************
         *	E1.37.1 RDM present
         * ***********************************/
        public const int E137_1_PRESET_NOT_PROGRAMMED = (0x00);
        /// <summary>
        /// Preset states come back per preset in E137_1_PRESET_STATUS. PROGRAMMED_READ_ONLY means
        /// the scene exists but a SET to change it should be refused.
        /// </summary>
        public const int E137_1_PRESET_PROGRAMMED = (0x01);
        public const int E137_1_PRESET_PROGRAMMED_READ_ONLY = (0x02);

        public const int E137_1_MERGEMODE_DEFAULT = (0x00);
        /// <summary>
        /// Merge modes for E137_1_PRESET_MERGEMODE: one byte, with 0xFF as "other" after the listed
        /// 0x00–0x03.
        /// </summary>
        public const int E137_1_MERGEMODE_HTP = (0x01);
        public const int E137_1_MERGEMODE_LTP = (0x02);
        public const int E137_1_MERGEMODE_DMX_ONLY = (0x03);
        public const int E137_1_MERGEMODE_OTHER = (0xFF);



        /** definitions of slot types */
        public const int ST_PRIMARY = 0;
        /// <summary>
        /// Slot type 0 marks a primary slot and 1–7 mark secondary slots that modify another slot;
        /// 255 is used when the type is not defined.
        /// </summary>
        public const int ST_SEC_FINE = 1;
        public const int ST_SEC_TIMING = 2;
        public const int ST_SEC_SPEED = 3;
        public const int ST_SEC_CONTROL = 4;
        public const int ST_SEC_INDEX = 5;
        public const int ST_SEC_ROTATION = 6;
        public const int ST_SEC_INDEX_ROTATE = 7;
        public const int ST_SEC_UNDEFINED = 255;

        /** definitions of slot descriptions */
        public const int SD_INTENSITY = 1;
        public const int SD_INTENSITY_MASTER = 2;
        /// <summary>
        /// Slot description IDs put the group in the high byte and the item in the low byte. PAN
        /// 257 is 0x0101 (group 1, item 1) and TILT 258 is 0x0102. COLOR_WHEEL 513 is 0x0201 and
        /// COLOR_SEMAPHORE 528 is 0x0210, so item numbers within a group are not always
        /// consecutive.
        /// </summary>
        public const int SD_PAN = 257;
        public const int SD_TILT = 258;
        public const int SD_COLOR_WHEEL = 513;
        public const int SD_COLOR_SUB_CYAN = 514;
        public const int SD_COLOR_SUB_YELLOW = 515;
        public const int SD_COLOR_SUB_MAGENTA = 516;
        public const int SD_COLOR_ADD_RED = 517;
        public const int SD_COLOR_ADD_GREEN = 518;
        public const int SD_COLOR_ADD_BLUE = 519;
        public const int SD_COLOR_CORRECTION = 520;
        public const int SD_COLOR_SCROLL = 521;
        public const int SD_COLOR_SEMAPHORE = 528;
        public const int SD_STATIC_GOBO_WHEEL = 769;
        public const int SD_ROTO_GOBO_WHEEL = 770;
        public const int SD_PRISM_WHEEL = 771;
        public const int SD_EFFECTS_WHEEL = 772;
        public const int SD_BEAM_SIZE_IRIS = 1025;
        public const int SD_EDGE = 1026;
        public const int SD_FROST = 1027;
        public const int SD_STROBE = 1028;
        public const int SD_ZOOM = 1029;
        public const int SD_FRAMING_SHUTTER = 1030;
        public const int SD_SHUTTER_ROTATE = 1031;
        public const int SD_DOUSER = 1032;
        public const int SD_BARN_DOOR = 1033;
        public const int SD_LAMP_CONTROL = 1281;
        public const int SD_FIXTURE_CONTROL = 1282;
        public const int SD_FIXTURE_SPEED = 1283;
        public const int SD_MACRO = 1284;
        /// <summary>
        /// 65535 is the largest 16-bit value, kept for slots without a listed description.
        /// </summary>
        public const int SD_UNDEFINED = 65535; /* 0xffff */


        /** DEFINITIONS FOR THIS DEVICE SPEFIC **/
        public const int STS_OVERTEMP = 0x21;
        /// <summary>
        /// Device status IDs, written one in hex and one in decimal: 0x21 is 33, and 80 is 0x50.
        /// Each pairs by name with a STATUS_..._DESC string below.
        /// </summary>
        public const int STS_READY = 80;

        /// <summary>
        /// Written as 2 bytes in DEVICE_INFO: 19 is 0x0013 and goes out as 0x00, 0x13.
        /// </summary>
        public const int MODEL_ID = 19;
        /// <summary>
        /// A 4-byte value: 65536 is 0x00010000, so it is sent as 0x00, 0x01, 0x00, 0x00.
        /// </summary>
        public const int SOFTWARE_VERS_ID = 65536;
        /// <summary>
        /// 511 is 0x01FF, the same value as E120_PRODUCT_CATEGORY_FIXTURE_OTHER: coarse group
        /// fixture, fine type "other".
        /// </summary>
        public const int RDM_PRODUCT_CATEGORY = 511;
        /// <summary>
        /// 256 is 0x0100, the same value as E120_PROTOCOL_VERSION: major version 1 in the high
        /// byte, minor 0 in the low byte.
        /// </summary>
        public const int PROTOCOLL_VERSION = 256;

        /// <summary>
        /// Fourteen model descriptions, suffixes 0 to 13. Each pairs with the RDM_DEVICE_LABEL_ of
        /// the same suffix, so adding or removing one entry means doing the same in the other list.
        /// </summary>
        public const string RDM_DEVICE_MODEL_DESCRIPTION_0 = "DesertSnow RGBW 2 LEDS/CH";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_1 = "ARCHILINE 13W RGBW 320mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_2 = "ARCHILINE 13W RGBW 371mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_3 = "ARCHILINE 13W RGBW 321mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_4 = "ARCHILINE 13W RGBW 375mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_5 = "ARCHILINE 26W RGBW 620mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_6 = "ARCHILINE 22W RGBW 561mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_7 = "ARCHILINE 22W RGBW 501mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_8 = "ARCHILINE 22W RGBW 565mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_9 = "ARCHILINE 39W RGBW 920mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_10 = "ARCHILINE 44W RGBW 1051mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_11 = "ARCHILINE 44W RGBW 1001mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_12 = "ARCHILINE 44W RGBW 1055mm";
        public const string RDM_DEVICE_MODEL_DESCRIPTION_13 = "ARCHILINE 52W RGBW 1220mm";

        /// <summary>
        /// Reported for E120_MANUFACTURER_LABEL as a plain ASCII string with no terminator, as are
        /// the other label strings here.
        /// </summary>
        public const string RDM_MANUFACTURER_LABEL = "www.fixturemaker.example";

        /// <summary>
        /// Device labels, matched to the model descriptions above by suffix 0–13.
        /// </summary>
        public const string RDM_DEVICE_LABEL_0 = "ED212 2 LEDS 4CH 360mA";
        public const string RDM_DEVICE_LABEL_1 = "ARCHILINE ART.92070";
        public const string RDM_DEVICE_LABEL_2 = "ARCHILINE ART.92100";
        public const string RDM_DEVICE_LABEL_3 = "ARCHILINE ART.92083";
        public const string RDM_DEVICE_LABEL_4 = "ARCHILINE ART.92080";
        public const string RDM_DEVICE_LABEL_5 = "ARCHILINE ART.92072";
        public const string RDM_DEVICE_LABEL_6 = "ARCHILINE ART.92104";
        public const string RDM_DEVICE_LABEL_7 = "ARCHILINE ART.92084";
        public const string RDM_DEVICE_LABEL_8 = "ARCHILINE ART.92081";
        public const string RDM_DEVICE_LABEL_9 = "ARCHILINE ART.92074";
        public const string RDM_DEVICE_LABEL_10 = "ARCHILINE ART.92108";
        public const string RDM_DEVICE_LABEL_11 = "ARCHILINE ART.92093";
        public const string RDM_DEVICE_LABEL_12 = "ARCHILINE ART.92082";
        public const string RDM_DEVICE_LABEL_13 = "ARCHILINE ART.92078";

        /// <summary>
        /// Text for E120_SOFTWARE_VERSION_LABEL. It is kept apart from the numeric
        /// SOFTWARE_VERS_ID, so changing one leaves the other as it was.
        /// </summary>
        public const string RDM_SW_VERSION_LABEL = "14-06-2017 240Hz Dimming";

        /// <summary>
        /// The four personalities cover every on/off mix of two settings named in the text. Index 0
        /// has both on and index 3 has both off.
        /// </summary>
        public const string RDM_PERSONALITY0_DESC = "smooth gamma";
        public const string RDM_PERSONALITY1_DESC = "no smooth gamma";
        public const string RDM_PERSONALITY2_DESC = "smooth no gamma";
        public const string RDM_PERSONALITY3_DESC = "no smooth no gamma";

        /// <summary>
        /// Four single-byte channels, one slot per colour. They are declared out of slot order, so
        /// pick a string by the slot number in its name, not by its position here.
        /// </summary>
        public const string RDM_SLOT0_DESC_a = "White Channel";
        public const string RDM_SLOT2_DESC_a = "Green Channel";
        public const string RDM_SLOT3_DESC_a = "Blu Channel";
        public const string RDM_SLOT1_DESC_a = "Red Channel";

        /// <summary>
        /// Six slots for three colours at two bytes each. Every colour takes an lsb slot and the
        /// msb slot after it: red is slots 0 (lsb) and 1 (msb). A colour's 16-bit level is msb ×
        /// 256 + lsb, for example 0x12, 0x34 gives 0x1234 = 4660.
        /// </summary>
        public const string RDM_SLOT1_DESC_b = "Red msb";
        public const string RDM_SLOT0_DESC_b = "Red lsb";
        public const string RDM_SLOT3_DESC_b = "green msb";
        public const string RDM_SLOT2_DESC_b = "green lsb";
        public const string RDM_SLOT5_DESC_b = "blu lsb";
        public const string RDM_SLOT4_DESC_b = "blu msb";

        /// <summary>
        /// Name reported in SENSOR_DEFINITION for the device's temperature sensor.
        /// </summary>
        public const string SENSOR_DESC = "Temperatura";

        /// <summary>
        /// The digits in each name match the custom PID it describes, so PARAM8000 goes with
        /// 0x8000, FENSAZO_PIX_PER_LED.
        /// </summary>
        public const string PARAM8000_DESC = "Led rgbw per pixel";
        public const string PARAM8001_DESC = "Total rgbw led";
        public const string PARAM8002_DESC = "Correction";
        /// <summary>
        /// By the digit rule above, 8003 and 8004 describe 0x8003 (32771) and 0x8004 (32772), the
        /// t_UP_LIM and t_DW_LIM PIDs.
        /// </summary>
        public const string PARAM8003_DESC = "Sblock Level overtemp";
        public const string PARAM8004_DESC = "Block Level overtemp";
        public const string PARAM8005_DESC = "Step numbers";

        public const string PARAMFEDE_DESC = "RISERVATO (TIPO DEVICE)";


        /// <summary>
        /// Status texts paired by name with STS_OVERTEMP and STS_READY above.
        /// </summary>
        public const string STATUS_OVERTEMP_DESC = "Sensor 1 over temp at 85 degrees C";
        public const string STATUS_READY_DESC = "All channel are ready...";




        /*****************
         * DMX RELATED DEF
         * **************/

        public const int MAX_DMX_TX_PACKET = 513;
        /// <summary>
        /// A DMX frame holds one start code byte plus up to 512 slots, which gives 513. Addresses,
        /// and DMX_PACKET_SIZE below, count only the 512 slots.
        /// </summary>
        public const int MAX_DMX_START_ADDRESS = 512;
        /// <summary>
        /// Same value as MAX_DMX_TX_PACKET; both give the full frame size including the start code
        /// byte.
        /// </summary>
        public const int MAX_LENGTH_DMX_PACKET = 513;


        /// <summary>
        /// Upper bound for RDM text fields. Callers sending any string constant from this class as
        /// a label should check its length against this value first.
        /// </summary>
        public const int RDM_MAX_STRING_LENGTH = 32;

        /// <summary>
        /// These values are not in proportion to the durations in their names: 2 ms gives 124 while
        /// 176 µs gives 245. A new duration cannot be got by scaling an existing value.
        /// </summary>
        public const int T0_2MS = 124;
        public const int T0_176us = 245;
        public const int T0_352us = 234;
        public const int T0_480us = 225;




        /*DMX*/

        public const int GET_WIDGET_PARAMS = 3;
        /// <summary>
        /// Message labels for frames sent to and from the DMX interface. GET_WIDGET_SN at 10 comes
        /// after the 3–9 run.
        /// </summary>
        public const int GET_WIDGET_SN = 10;
        /// <summary>
        /// Has the same value, 3, as GET_WIDGET_PARAMS. A switch on the label can hold only one of
        /// the two names, and a reply is told from a request by direction, not by label.
        /// </summary>
        public const int GET_WIDGET_PARAMS_REPLY = 3;
        public const int SET_WIDGET_PARAMS = 4;
        public const int SET_DMX_RX_MODE = 5;
        public const int SET_DMX_TX_MODE = 6;
        public const int SEND_DMX_RDM_TX = 7;
        public const int RECEIVE_DMX_ON_CHANGE = 8;
        public const int RECEIVED_DMX_COS_TYPE = 9;


        public const int ONE_BYTE = 1;
        /// <summary>
        /// 126 is 0x7E and 231 is 0xE7, the bytes that open and close each interface frame. They
        /// are different from the RDM start code 0xCC above.
        /// </summary>
        public const int DMX_START_CODE = 126;
        public const int DMX_END_CODE = 231;
        /// <summary>
        /// 255 is 0xFF, the largest value an unsigned byte holds.
        /// </summary>
        public const int OFFSET = 255;
        /// <summary>
        /// Fixed header size in bytes, counted separately from the payload and from the one end
        /// byte.
        /// </summary>
        public const int DMX_HEADER_LENGTH = 4;
        public const int BYTE_LENGTH = 8;

        /// <summary>
        /// Has the same value, 5, as SET_DMX_RX_MODE, so both cannot be separate cases in one
        /// switch on the same label.
        /// </summary>
        public const int HEADER_RDM_LABEL = 5;

        public const int NO_RESPONSE = 0;
        /// <summary>
        /// Slot count only, one less than MAX_LENGTH_DMX_PACKET, because the start code byte is not
        /// counted.
        /// </summary>
        public const int DMX_PACKET_SIZE = 512;
    }
}
