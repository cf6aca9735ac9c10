/*
 * Keeps what the program knows about one device: its identity bytes and identity text, version
 * strings, DMX settings, lamp and usage counters, labels, personality descriptions and a list of
 * manufacturer parameter records. Values arrive through setters, many of them from
 * Functions.setUpData, which decodes raw response buffers, and are read back through getters.
 * Setting the model ID also refreshes the controller flag by asking a TableOfModelIDS lookup. The
 * per-parameter accessors address listOfParameters by position, so addParameters has to create a
 * slot before any of them is used for that index.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Tester;

namespace DMX_
{
    /// <summary>
    /// Instances start empty and are filled field by field; nothing here checks that a value is in
    /// range or that related fields agree with each other.
    /// </summary>
    class Dispositivo
    {
        /// <summary>
        /// Set only through setIfController, which setDeviceModelID calls, so it follows the last
        /// model ID given.
        /// </summary>
        private Boolean controller;
        private Boolean identify;
        private String firmwareVersion = "";
        /// <summary>
        /// Raw six-byte identity written by setDevID; getDevID hands out this same array, so a
        /// caller that changes its contents changes the stored bytes.
        /// </summary>
        private Byte[] Dev = new byte[6];
        /// <summary>
        /// Text form of the identity, set on its own; nothing here derives it from Dev or keeps the
        /// two in step.
        /// </summary>
        private String deviceId = "";
        private String rdmProtocolVersion = "";
        private int deviceModelID;
        private String deviceModelDescription = "";
        private String productCategory = "";
        private String softwareVersionID = "";
        private int footPrint;
        /// <summary>
        /// Public, so other code can write it directly and bypass setDMXstartAddress; both routes
        /// store the same value.
        /// </summary>
        public int dmxStartAddress;
        private int numberOfPersonalities;
        private int personalityNumber;
        private String portAddress = "";
        /// <summary>
        /// Personality texts in the order they were added; position i is what
        /// getPersonalityDescriptionItem(i) returns.
        /// </summary>
        private List<string> listOfPersonalityDescription = new List<String>();
        private int subDeviceCount;
        private int sensorCount;
        private int lampHours;
        private int lampStrikes;
        private int lampState;
        private int powerCicle;
        private int deviceHours;
        private int realTimeClock;
        private String bootSoftwareVersion = "";
        private int lampMode;
        private String deviceLabel = "";
        private String manufacturerLabel = "";

        // Manufacturer Parameter 
        private List<Parameters> listOfParameters = new List<Parameters>(); 
/////////////////////////////////////////////////////////////////////////////
        TableOfModelIDS myTable = new TableOfModelIDS();

        /// <summary>
        /// Fields keep their initializers: empty strings, zeros, false and a six-byte array of
        /// zeros.
        /// </summary>
        public Dispositivo()
        {
           
        }

        public void setIfController(Boolean controller)
        {
            this.controller = controller;
        }

        public Boolean isController()
        {
            return this.controller;
        }

        public String getFirmwareVersion()
        {
            return this.firmwareVersion;
        }

        public void setFirmwareVersion(String frimwareVersion)
        {
            this.firmwareVersion = frimwareVersion;
        }

        /// <summary>
        /// Reads only the first byte: 0 gives false and any other value gives true, so {0x01} and
        /// {0xFF} both count as on. An empty array throws IndexOutOfRangeException.
        /// </summary>
        public void setIdentify(byte[] identify)
        {
            if (identify[0] == 0)
                this.identify = false;
            else this.identify = true;
        }

        public Boolean getIdentify()
        {
            return this.identify;
        }

        public void setPersonalityNumber(int personalityNumber)
        {
            this.personalityNumber = personalityNumber;
        }

        public int getPersonalityNumber()
        {
            return this.personalityNumber;
        }

        /// <summary>
        /// Copies exactly six bytes starting at p into the existing Dev array; the caller has to
        /// guarantee six readable bytes there, since nothing checks the pointer. Callers need an
        /// unsafe context to pass it.
        /// </summary>
        public unsafe void setDevID(byte* p)
        {

            for (int i = 0; i < 6; i++)
            {

                this.Dev[i] = p[i];
            }

        }
     
        public byte[] getDevID()
        {
            return this.Dev;
        }

        public String getDeviceID()
        {
            return this.deviceId;
        }

        public void setDeviceID(String deviceId)
        {
            this.deviceId = deviceId;
        }

        public int getSensorCount()
        {
            return this.sensorCount;
        }

        public void setSensorCount(int sensorCount)
        {
            this.sensorCount = sensorCount;
        }

        public int getDMXstartAddress()
        {
            return this.dmxStartAddress;
        }

        public void setDMXstartAddress(int dmxStartAddress)
        {
            this.dmxStartAddress = dmxStartAddress;
        }

        public String getRdmProtocolVersion()
        {
            return this.rdmProtocolVersion;
        }

        public void setRdmProtocolVersion(String rdmProtocolVersion)
        {
            this.rdmProtocolVersion = rdmProtocolVersion;
        }

        public int getDeviceModelID()
        {
            return this.deviceModelID;
        }

        /// <summary>
        /// Storing a model ID also recomputes the controller flag, so a value given to
        /// setIfController before this call is overwritten by the table lookup.
        /// </summary>
        public void setDeviceModelID(int deviceModelID)
        {
            this.deviceModelID = deviceModelID;
            this.setIfController(myTable.isController(deviceModelID));
        }

        public String getDeviceModelDescription()
        {
            return this.deviceModelDescription;
        }

        public void setDeviceModelDescription(String deviceModelDescription)
        {
            this.deviceModelDescription = deviceModelDescription;
        }

        public String getProductCategory()
        {
            return this.productCategory;
        }

        public void setProductCategory(String productCategory)
        {
            this.productCategory = productCategory;
        }

        public String getSoftwareVersionID()
        {
            return this.softwareVersionID;
        }

        public void setSoftwareVersionID(String softwareVersionID)
        {
            this.softwareVersionID = softwareVersionID;
        }

        public int getFootPrint()
        {
            return this.footPrint;
        }

        public void setFootPrint(int footPrint)
        {
            this.footPrint = footPrint;
        }

        /// <summary>
        /// Counts the stored descriptions rather than returning the value given to
        /// setNumberOfPersonalities, so it stays 0 until addListOfPersonalityDescriptionItem has
        /// been called.
        /// </summary>
        public int getNumberOfPersonalities()
        {
            return this.listOfPersonalityDescription.Count;
        }

        /// <summary>
        /// Only stores the number; it does not size or fill the description list.
        /// </summary>
        public void setNumberOfPersonalities(int numberOfPersonalities)
        {
            this.numberOfPersonalities = numberOfPersonalities;
        }

        public String getPortAddresst()
        {
            return this.portAddress;
        }

        public void setPortAddress(String portAddress)
        {
            this.portAddress = portAddress;
        }

        public int getSubDeviceCount()
        {
            return this.subDeviceCount;
        }

        public void setSubDeviceCount(int subDeviceCount)
        {
            this.subDeviceCount = subDeviceCount;
        }

        public int getLampHours()
        {
            return this.lampHours;
        }

        public void setLampHours(int lampHours)
        {
            this.lampHours = lampHours;
        }

        public int getDeviceHours()
        {
            return this.deviceHours;
        }

        public void setDeviceHours(int deviceHours)
        {
            this.deviceHours = deviceHours;
        }

        public int getLampStrikes()
        {
            return this.lampStrikes;
        }

        public void setLampStrikes(int lampStrikes)
        {
            this.lampStrikes = lampStrikes;
        }

        public int getLampState()
        {
            return this.lampState;
        }

        public void setLampState(int lampState)
        {
            this.lampState = lampState;
        }

        public int getPowerCicle()
        {
            return this.powerCicle;
        }

        public void setPowerCicle(int powerCicle)
        {
            this.powerCicle = powerCicle;
        }

        public int getRealTimeClock()
        {
            return this.realTimeClock;
        }

        public void setRealTimeClock(int realTimeClock)
        {
            this.realTimeClock = realTimeClock;
        }

        public String getBootSoftwareVersion()
        {
            return this.bootSoftwareVersion;
        }

        public void setBootSoftwareVersion(String bootSoftwareVersion)
        {
            this.bootSoftwareVersion = bootSoftwareVersion;
        }

        public int getLampMode()
        {
            return this.lampMode;
        }

        public void setLampMode(int lampMode)
        {
            this.lampMode = lampMode;
        }

        public String getDeviceLabel()
        {
            return this.deviceLabel;
        }

        public void setDeviceLabel(String deviceLabel)
        {
            this.deviceLabel = deviceLabel;
        }

        public String getManufacturerLabel()
        {
            return this.manufacturerLabel;
        }

        public void setManufacturerLabel(String manufacturerLabel)
        {
            this.manufacturerLabel = manufacturerLabel;
        }

        /// <summary>
        /// i is a zero-based position in the description list; a value outside 0 to Count-1 throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public string getPersonalityDescriptionItem(int i)
        {
            return this.listOfPersonalityDescription[i];
        }

        /// <summary>
        /// Appends without checking for duplicates, so adding the same text twice counts twice.
        /// </summary>
        public void addListOfPersonalityDescriptionItem(string PersonalityDescription)
        {
            this.listOfPersonalityDescription.Add(PersonalityDescription);
        }

        /// <summary>
        /// Appends a blank Parameters record; right after the call its index is
        /// getNumberOfParameters() - 1, and that index is what the accessors below take.
        /// </summary>
        public void addParameters()
        {
            this.listOfParameters.Add(new Parameters());
        }

        public int getNumberOfParameters()
        {
            return this.listOfParameters.Count;
        }

        /// <summary>
        /// Each accessor from here on takes the parameter's list position; an index not yet created
        /// by addParameters throws ArgumentOutOfRangeException.
        /// </summary>
        public string getParametersDescritpionItem(int i)
        {
            return this.listOfParameters[i].getDescription();
        }

        /// <summary>
        /// The value comes first and the position second, the same order every setter below uses.
        /// </summary>
        public void setParametersDescritpionItem(string ParametersDescritpion, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setDescription(ParametersDescritpion);
        }

        /// <summary>
        /// The PID is returned as the stored text; no parsing happens here.
        /// </summary>
        public string getPID(int ParameterNumber)
        {
            return this.listOfParameters[ParameterNumber].getPID();
        }

        public void setPID(string ParameterPID, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setPID(ParameterPID);
        }

        public int getPDLSize(int ParameterNumber)
        {
            return this.listOfParameters[ParameterNumber].getPDLSize();
        }

        public void setPDLSize(int PDLSize, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setPDLSize(PDLSize);
        }

        public int getDataType(int ParameterNumber)
        {
            return this.listOfParameters[ParameterNumber].getDataType();
        }

        public void setDataType(int dataType, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setDataType(dataType);
        }

        public int getCommandClass(int ParameterNumber)
        {
            return this.listOfParameters[ParameterNumber].getCommandClass();
        }

        public void setCommandClass(int CommandClass, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setCommandClass(CommandClass);
        }

        public int getUnit(int ParameterNumber)
        {
            return this.listOfParameters[ParameterNumber].getUnit();
        }

        public void setUnit(int unit, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setUnit(unit);
        }

        public int getPrefix(int ParameterNumber)
        {
            return this.listOfParameters[ParameterNumber].getPrefix();
        }

        public void setPrefix(int prefix, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setPrefix(prefix);
        }

        public int getMinValidValue(int ParameterNumber)
        {
            return this.listOfParameters[ParameterNumber].getMinValidValue();
        }

        /// <summary>
        /// Stored as given; nothing checks that the minimum stays below the maximum or that the
        /// default lies between them.
        /// </summary>
        public void setMinValidValue(int minValidValue, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setMinValidValue(minValidValue);
        }

        public int getMaxValidValue(int ParameterNumber)
        {
            return this.listOfParameters[ParameterNumber].getMaxValidValue();
        }

        public void setMaxValidValue(int MaxValidValue, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setMaxValidValue(MaxValidValue);
        }

        public int getDefaultValue(int ParameterNumber)
        {
            return this.listOfParameters[ParameterNumber].getDefaultValue();
        }

        public void setDefaultValue(int DefaultValue, int ParameterNumber)
        {
            this.listOfParameters[ParameterNumber].setDefaultValue(DefaultValue);
        }
    }
}
