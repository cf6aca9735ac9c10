/*
 * Runs a test sequence on a chain of RDM devices. start discovers the devices; when exactly 7 are
 * found, it addresses them, discovers again and checks that the sorted DMX start addresses step by
 * a fixed gap. Discovery fills myListOfDevices, and the addressing, flashing and check steps all
 * read that list, so discoveryPaseo has to run before any of them. Optional flashing puts each
 * non-controller device in its bootloader and writes flash pages, then EEPROM pages, confirming
 * each page by an echoed checksum. Progress goes to the form's text field and to the numeric state
 * read through getState.
 */
using DMX_;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

namespace Tester
{
    class PaseoPixelTester
    {

        /// <summary>
        /// Flash passes this list to WriteEE, which writes it after the flash pages, so it has to
        /// be set before a flash runs.
        /// </summary>
        public void SetEEdata(List<IntelHexPage> mylistOfEE)
        {
            this.mylistOfEEdata = mylistOfEE;
        }

        /// <summary>
        /// Cleared by setStopThread(true). discoveryPaseo, AddressMyDevice,
        /// checkIfAddressingIsCorrect and start test it on entry and return early, so a stop takes
        /// effect only when one of them is next entered.
        /// </summary>
        private bool ThreadHasToWork = true;

        /// <summary>
        /// Static, so every tester instance shares it; the bootloader, page-send and EEPROM calls
        /// below all go through it.
        /// </summary>
        static RDMfunctions myRdmFunctions = new RDMfunctions();
        /// <summary>
        /// Started at construction; start prints its elapsed time before and after the addressing
        /// step.
        /// </summary>
        Stopwatch sw = Stopwatch.StartNew();

        private int discriminatorTest;
        private Stopwatch sw1;
        private Personality myPersonality;
        private IdentifyDevice myDeviceState;
        int totalDeviceCount;
        List<Dispositivo> myListOfDevices;
        /// <summary>
        /// Lets start retry itself once when discovery does not return 7. Nothing sets it back to
        /// true, so only the first failing call of an instance retries.
        /// </summary>
        bool firstTime = true;
        ThreadManagement myThread;
        Discovery myDiscovery;
        Informations myInformation;
        private bool stopThread;
        /// <summary>
        /// Incremented by every discoveryPaseo run that passes the stop check, recursive repeater
        /// runs included.
        /// </summary>
        private int discoveryNumber;
        private int currentDeviceNumber;
        private Form1 myMainForm;
        private readonly int index;
        /// <summary>
        /// Progress code read through getState: -1 before any discovery, 0 to 4 during discovery
        /// and repeater setup, 5 to 8 during addressing and 10 during the address check.
        /// </summary>
        int state = -1;
        /// <summary>
        /// Static flash pages that WriteFlash walks; getMyListOfPages replaces it before each
        /// device is flashed.
        /// </summary>
        static List<IntelHexPage> myListOfPage;
        private List<IntelHexPage> mylistOfEEdata;
        private int breaktime;
        /// <summary>
        /// Depth of repeater recursion in discoveryPaseo; start resets it, so each run allows two
        /// repeater retries.
        /// </summary>
        private byte discoveryTry;
        private int addressSkip;

        public PaseoPixelTester(ThreadManagement myThread, Form1 myMainForm, int testType)
        {
            this.myMainForm = myMainForm;
            this.myThread = myThread;
            // Expected gap between consecutive DMX start addresses in checkIfAddressingIsCorrect:
            // 8 for test type 2, 2 for any other test type.
            if(testType == 2)
            {
                addressSkip = 8;
            }
            else
            {
                addressSkip = 2;
            }

        }

        /// <summary>
        /// Inverted into ThreadHasToWork: true stops the steps, and false lets them run again.
        /// </summary>
        public void setStopThread(bool value)
        {
            ThreadHasToWork = !value;
        }

        /// <summary>
        /// Returns the number of devices found, or 0 when the thread has been stopped. When a
        /// controller is found among fewer than 7 devices it is put in repeater mode and discovery
        /// runs again, at most twice, so the count returned is the one from the outer call.
        /// </summary>
        public int discoveryPaseo()
        {
            if (!(ThreadHasToWork))
            {
                return 0;
            }
            // The helpers and the device list are rebuilt on every run, so a recursive run
            // replaces the list and count the outer run had.
            sw1 = Stopwatch.StartNew();
            myPersonality = new Personality();
            myDeviceState = new IdentifyDevice();
            myListOfDevices = new List<Dispositivo>();
            myDiscovery = new Discovery();
            myInformation = new Informations();
            setTextFromForm("Discovery in progress");
            state = 0;
            // A count that is not above 0 skips everything below and is returned as it is.
            totalDeviceCount = myDiscovery.start(myThread);
            discoveryNumber = discoveryNumber + 1;
            Byte[] pvReceive_Data = new Byte[150];
            Byte[] pvSend_Data = new Byte[150];
            String customLabel = "";
            if (totalDeviceCount > 0)
            {
                Console.WriteLine("Found " + totalDeviceCount.ToString() + " devices");
                setTextFromForm("Found " + totalDeviceCount.ToString() + " devices");
               
                // The tick and comms loops are started before device information is read;
                // startThread does nothing if they already run.
                myThread.startThread();
                // The new empty list is handed to myInformation.get and read afterwards, so the
                // checks below see what that call stored in it.
                state = 1; myInformation.get(myListOfDevices, totalDeviceCount, ref customLabel);

                // Example: 3 devices with a controller at index 0 and discoveryTry 0 enter the
                // repeater setup; 7 devices, a non-controller first or a third try skip it.
                if (myListOfDevices.Count < 7 && myListOfDevices[0].isController() && discoveryTry < 2) {
                    state = 2;
                    Console.WriteLine("Setting Controller in DMX/RDM Repeater");
                    setTextFromForm("Setting Controller in DMX/RDM Repeater");
                    if (myDeviceState.isIdentifyOn(myListOfDevices, 0))
                    {
                        myDeviceState.set(myListOfDevices, 0, true, 100);
                    }
                    // Only byte 0 of the 150-byte buffer is set, so the personality call gets the
                    // rest as zeros.
                    pvSend_Data[0] = Constants.dmxRepeater;
                    myPersonality.set(myListOfDevices[0].getDevID(), pvSend_Data);
                    Thread.Sleep(4000);
                    state = 3;
                    Console.WriteLine("Identify sul Controller");
                    setTextFromForm("Set IdentifyOn on the Controller");
                    myDeviceState.set(myListOfDevices, 1, true, 4000);
                    if (myDeviceState.isIdentifyOn(myListOfDevices, 0))
                    {
                        Console.WriteLine("Identify Attivato");
                    }
                    Console.WriteLine("Tolgo Identify dal Controller"); 
                    setTextFromForm("Set IdentifyOff on the Controller");
                    state = 4;
                    myDeviceState.set(myListOfDevices, 0, true, 4000);
                    if (myDeviceState.isIdentifyOn(myListOfDevices, 0))
                    {
                        Console.WriteLine("Identify Disattivato");
                    }
                    // The port is closed before the recursive discovery so that it starts from a
                    // fresh connection. Recursion stops once the controller stops appearing, 7 or
                    // more devices are found or discoveryTry reaches 2; it is 0 again afterwards.
                    myThread.closeComunication();
                    discoveryTry++;
                    discoveryPaseo();
                    discoveryTry = 0;
                }
            }
            // totalDeviceCount is a field, so after a repeater recursion this is the count stored
            // by the last nested discovery, not by the first one.
            return totalDeviceCount;
        }

        /// <summary>
        /// True only for 3.
        /// </summary>
        private bool numberOfDevices(int number)
        {
            if(number == 3)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Ends the current attempt by closing the port, then restarts the whole sequence through
        /// start with the last test type.
        /// </summary>
        private void notAllDevicesFound()
        {
            myDeviceState.set(myListOfDevices, 0, false, 400);
            myThread.closeComunication();
            start(discriminatorTest);
        }

        public void startAddressingRoutine()
        {
            AddressMyDevice(0);
        }

        /// <summary>
        /// breakTime counts No answers to the lamps prompt. Each No recurses with breakTime + 1, so
        /// the calls with 0 to 5 prompt, and the seventh call, with 6, returns without doing
        /// anything.
        /// </summary>
        void AddressMyDevice(int breakTime)
        {
            if(!ThreadHasToWork || breakTime > 5)
            {
                return;
            }
            
           
            Byte[] pvReceive_Data = new Byte[150];
            Byte[] pvSend_Data = new Byte[150];
            state = 5;
            setTextFromForm("Getting Information");
            // With 6 or fewer devices in the list, nothing is addressed and the method just
            // returns.
            if(myListOfDevices.Count > 6)
            {
                myDeviceState.set(myListOfDevices, 1, false, 500);
                Console.Beep(1000, 1000);
                if(MessageBox.Show("Are all the Lamps On?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                {
                    MessageBox.Show("Check the cables");
                    AddressMyDevice(breakTime + 1);
                    return;

                }
                // Flashing needs the checkbox ticked and ".hex" in the path text; addressing
                // continues whatever updateMyDevice returns.
                if(myMainForm.checkBoxFlashing.Checked && myMainForm.textBoxPath.Text.Contains(".hex"))
                {
                    
                    updateMyDevice(myListOfDevices);

                }
                state = 6;
                myDeviceState.set(myListOfDevices, 0, false, 500);
                if(discriminatorTest == 1)
                {
                    pvSend_Data[0] = Constants.addressing;
                }
                else
                {
                    pvSend_Data[0] = Constants.addressing;
                }
                // Each controller in the list gets the addressing personality, a 500 ms pause and
                // setDMXaddress with 39. The further 1 s pause is skipped when that call answers
                // with a NACK reason.
                for (int i = 0; i < myListOfDevices.Count; i++)
                {
                    if (myListOfDevices[i].isController())
                    {
                        myPersonality.set(myListOfDevices[i].getDevID(), pvSend_Data);
                        Thread.Sleep(500);
                        if (myDeviceState.setDMXaddress(myListOfDevices, i, 39) != Constants.ResponseTypeNackReason)
                        {
                            Thread.Sleep(1000);
                        }
                    }
                }
               
                state = 7;
                state = 8;
                setTextFromForm("Addressing on Paseo");
                myDeviceState.set(myListOfDevices, 1, true, 35000);
                setTextFromForm("Identify off");

                myDeviceState.set(myListOfDevices, 0, true, 1000);
            }
           

        }

        /// <summary>
        /// Returns true when at least one fixture was flashed. Every eligible fixture is flashed;
        /// controllers and IDs containing "FFFF0000" are never flashed.
        /// </summary>
        private bool updateMyDevice(List<Dispositivo> myListOfDevices)
        {
            bool firmwareUpdate = false;
            for(int i = 0; i < myListOfDevices.Count; i++)
            {

                // The && chain calls flashMyDevice only for eligible devices, and the trailing ||
                // keeps an earlier true. Example: a controller, a fixture that flashes and a
                // fixture that fails give false, true, true.
                firmwareUpdate = !myListOfDevices[i].isController() && !myListOfDevices[i].getDeviceID().Contains("FFFF0000") && flashMyDevice(i) || firmwareUpdate;
            }
            Console.WriteLine(firmwareUpdate);
            return firmwareUpdate;
        }

        
       



        /// <summary>
        /// The hex file is read again from the form's path for each device before that device is
        /// flashed.
        /// </summary>
        bool flashMyDevice(int index)
        {
            myListOfPage = getMyListOfPages();
            return Flash(index, myListOfPage);
        }

        /// <summary>
        /// The empty list is replaced by the result of ReadFileHex; a null result makes Flash
        /// return false before the bootloader is entered.
        /// </summary>
        private List<IntelHexPage> getMyListOfPages() {
            myListOfPage = new List<IntelHexPage>();
            ManageHexFile myHexFile = new ManageHexFile(this);
            myListOfPage = (myHexFile.ReadFileHex(myMainForm.textBoxPath.Text));
            return myListOfPage;
        }
       

        public string checkIfAddressingIsCorrect()
        {
            if(!ThreadHasToWork)
            {
                return "Thread Stopped";
            }
            Console.WriteLine("Ho trovato " + totalDeviceCount.ToString() + " dispositivi");
            int discovery_Try;
            // Discovery is repeated up to 5 times while fewer devices are counted than
            // currentDeviceNumber.
            for(discovery_Try = 0; totalDeviceCount < currentDeviceNumber && discovery_Try < 5; discovery_Try++)
            {
                discoveryPaseo();
            }
            if(discovery_Try >= 5)
            {
                return "Couldn't finish the discovery procedure correctly";
            }
            Thread.Sleep(500);
            // Sorting by start address lets the check compare neighbours regardless of discovery
            // order.
            orderDevices(myListOfDevices);
            bool test = true;
            state = 10;
            // Pairs start at index 1, so the lowest address is never compared. Example with
            // addressSkip 2: 1, 3, 5, 7 passes; 1, 3, 6 fails at 3 and 6, and index 1 gets
            // setIdentifyDevice.
            for (int i = 1; i < myListOfDevices.Count - 1; i++) {
               if(myListOfDevices[i].getDMXstartAddress() + addressSkip != myListOfDevices[i + 1].getDMXstartAddress()){
                    myDeviceState.setIdentifyDevice(myListOfDevices, 1, i);
                    test = false;
               }
            }
            // Addresses are reset and the port is closed before the result is reported, whether
            // the check passed or not.
            setDefaultAddressTest();
            myThread.closeComunication();
            if (test) {
                Console.Beep(1200, 300);
                Console.Beep(1500, 300);
                Console.Beep(1700, 300);

                return "Procedure Executed Correctly";
            }
            Console.Beep(4000, 1000);
            return "Wrong Addressing ";
        }
        

        /// <summary>
        /// Packet layout: 4 offset bytes, a length byte, then the data. Example: 64 data bytes give
        /// a 69-byte packet with byte 4 equal to 64.
        /// </summary>
        private static Byte[] BuilData(IntelHexPage myPage) {
            byte[] data = new byte[5 + myPage.GetData().Length];
            for (int i = 0; i < 4; i++) {
                data[i] = myPage.GetOffset()[i];
            }
            data[4] = (byte)myPage.GetData().Length;
            for (int i = 0; i < myPage.GetData().Length; i++) {
                data[i + 5] = myPage.GetData()[i];
            }
            return data;
        }
        /// <summary>
        /// Sends a one-byte payload, 1 to enter and 0 to leave, and returns the raw response code,
        /// which Flash compares with ResponseTypeAck.
        /// </summary>
        private unsafe static int SetDeviceInBootloader(byte* p, bool value)
        {

            byte[] pvReceive_Data = new Byte[150];
            byte[] pvOn_Off = new byte[] { 0 };
            if (value) pvOn_Off[0] = 1;
            return myRdmFunctions.SetEralBootRequest(p, pvReceive_Data, pvOn_Off, 1);
        }
        /// <summary>
        /// Sends each page and moves on only when the device echoes the checksum back. breaktime
        /// counts failures in a row and starts at 0 on each call; at 20 the flash is abandoned
        /// and false is returned.
        /// </summary>
        private unsafe bool WriteFlash(byte *p, Stopwatch myStopWatch) {
            byte[] pvTosend = Enumerable.Repeat<byte>(0xFF, 69).ToArray<byte>();
            myStopWatch.Start();
            breaktime = 0;
            for (int index = 0; index < myListOfPage.Count; )
            {
                // Example: page 5 of 20 shows 25 %; integer division rounds down.
                int percent = index * 100 / myListOfPage.Count;
                setTextFromForm("Flashing at " + percent.ToString() + " %");
                
                // Checked at the top of the loop, so the 20th failure in a row is caught before
                // another send.
                if (breaktime >= 20)
                {
                   Wait(50);
                    return false;
                }
                Stopwatch pageStopWatch = new Stopwatch();
                pvTosend = Enumerable.Repeat<byte>(0xFF, 69).ToArray<byte>();
                pvTosend = BuilData(myListOfPage[index]);
                // Only data bytes are summed, skipping the 5 header bytes. Example: data 01 02 FF
                // sums to 258, which matches reply bytes 5 and 6 holding 01 and 02.
                int totalChecksum = 0;
                for (int j = 5; j < pvTosend.Length; j++)
                {
                    totalChecksum = totalChecksum + pvTosend[j];
                }
                Byte[] pvReceive_Data = new Byte[150];

                pageStopWatch.Start();
                int contatore = 0;
              
                // A NACK counts as a failure, and the same page is sent again.
                if (myRdmFunctions.SendPage(p, pvReceive_Data, pvTosend, (byte)pvTosend.Length) == Constants.ResponseTypeNackReason)
                {
                    Console.WriteLine("Couldn't send Page: " + index.ToString());
                    Console.WriteLine("Error " + pvReceive_Data[1].ToString());
                    breaktime = breaktime + 1;
                }else
                {
                    Wait(10);
                    // Polls while the queued-message call returns 9, at most 10 times, with 5 ms
                    // spins between calls.
                    while (myRdmFunctions.getQuequeMessage(p, pvReceive_Data, 150) == 9 && contatore < 10)
                    {
                        Console.WriteLine("Richiesta numero: " + contatore.ToString() + " all'indirizzo" + index.ToString());
                        Wait(5);
                        contatore=contatore + 1;
                    }
                    // Reply bytes 5 and 6 form a 16-bit value, high byte first.
                    int receivedChecksum = (pvReceive_Data[5] * 256 + pvReceive_Data[6]);
                    if (totalChecksum == receivedChecksum)
                    {
                        index++;
                        breaktime = 0;
                    }
                    else
                    {
                        breaktime++;
                    }
                }
            }
            myStopWatch.Stop();
            return true;
        }

        /// <summary>
        /// Busy-waits: the calling thread spins on a stopwatch for time milliseconds instead of
        /// sleeping.
        /// </summary>
        private static void Wait(int time)
        {
            Stopwatch myStopWatch;
            myStopWatch = new Stopwatch();
            myStopWatch.Start();
            do
            {

            } while (myStopWatch.ElapsedMilliseconds < time);
        }

        /// <summary>
        /// Uses the same packet and checksum scheme as WriteFlash, but success is judged only by
        /// the echoed checksum. k counts mismatches in a row, and the 21st gives up with false.
        /// </summary>
        private unsafe bool WriteEE(byte* p, List<IntelHexPage> mylistOfEEdata)
        {
            byte[] pvTosend;
            int k = 0;
            for (int index = 0; index < mylistOfEEdata.Count;) {
                if (k > 20) {
                    return false;
                }
                Byte[] pvReceive_Data = new Byte[150];
                
                pvTosend = BuilData(mylistOfEEdata[index]);
                int totalChecksum = 0;
                for (int j = 5; j < pvTosend.Length; j++)
                {
                    totalChecksum = totalChecksum + pvTosend[j];
                }
                int contatore = 0;
                myRdmFunctions.writeEE(p, pvReceive_Data, pvTosend, (byte)pvTosend.Length);
                while (myRdmFunctions.getQuequeMessage(p, pvReceive_Data, 150) == 9 && contatore < 10)
                {
                    Console.WriteLine("Richiesta numero: " + contatore.ToString() + " all'indirizzo" + index.ToString());
                    Thread.Sleep(5);
                    contatore++;
                }
                int receivedChecksum = (pvReceive_Data[5] * 256 + pvReceive_Data[6]);
                if (totalChecksum == receivedChecksum)
                {
                    index++;
                    k = 0;
                }
                else
                {
                    k++;
                }
            } return true;
           
        }
        /// <summary>
        /// Order matters: enter the bootloader, write flash, write EEPROM, then leave the
        /// bootloader. If either write fails, the device is left in the bootloader. Entering is
        /// tried 7 times, 500 ms apart. Returns true only when both writes were taken.
        /// </summary>
        private unsafe bool Flash(int deviceNumber, List<IntelHexPage> myListOfPage)
        {
            // The ID bytes stay pinned for the whole sequence because every RDM call below takes
            // the raw pointer.
            fixed (byte* p = myListOfDevices[deviceNumber].getDevID())
            {
                Stopwatch myStopWatch;
                Byte[] pvReceive_Data = new Byte[150];
                if (myListOfPage == null)
                {
                    return false;
                }
                int i = 0;
                while (SetDeviceInBootloader(p, true) != Constants.ResponseTypeAck)
                {
                    if(i > 5)
                    {
                        return false;
                    }
                    Thread.Sleep(500);
                    i = i + 1;
                }
                Thread.Sleep(500);
                myStopWatch = new Stopwatch();
                if (WriteFlash(p, myStopWatch))
                {
                    if (WriteEE(p, mylistOfEEdata)) {
                        myStopWatch.Stop();
                        Thread.Sleep(500);
                        SetDeviceInBootloader(p, false);
                        myStopWatch.Stop();
                        Thread.Sleep(500);
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// In-place bubble sort by ascending start address. Swapping only on a strict greater-than
        /// keeps devices with equal addresses in their order, and an empty or one-item list is left
        /// unchanged.
        /// </summary>
        public static void orderDevices(List<Dispositivo> myListOfDevices)
        {
            Dispositivo temp = new Dispositivo();
            for(int j = 0; j < myListOfDevices.Count -1; j++)
            {
                for (int i = 0; i < myListOfDevices.Count-1; i++)
                {
                    if(myListOfDevices[i].getDMXstartAddress() > myListOfDevices[i + 1].getDMXstartAddress())
                    {
                        temp = myListOfDevices[i];
                        myListOfDevices[i] = myListOfDevices[i + 1];
                        myListOfDevices[i + 1] = temp;
                    }
                }
            }
            
        }
        public int getState()
        {
            return state;
        }
        public int getDiscoveryNumber()
        {
            return discoveryNumber;
        }

        public void setTextFromForm(string text)
        {
            myMainForm.SetTextField(text);
        }

        /// <summary>
        /// Test types up to 2 put every device back to setDMXaddress 1; other types keep the tested
        /// addresses.
        /// </summary>
        void setDefaultAddressTest()
        {
            if(discriminatorTest <= 2)
            {
                for(int i = 0; i < myListOfDevices.Count; i++)
                {
                    myDeviceState.setDMXaddress(myListOfDevices, i, 1);
                }
            }
        }

        /// <summary>
        /// Exactly 7 devices lead to addressing, a fresh discovery and the address check, whose
        /// message is returned. Any other count retries start once per instance through firstTime,
        /// then beeps and reports that no devices were found.
        /// </summary>
        public string start(int value)
        {
            discoveryTry = 0;
            if (!(ThreadHasToWork))
            {
                return "";
            }
            discriminatorTest = value;
            if(discoveryPaseo() == 7 && (ThreadHasToWork))
            {

                Console.WriteLine(sw.Elapsed);
                startAddressingRoutine();
                discoveryPaseo();
                Console.WriteLine(sw.Elapsed);
                return (checkIfAddressingIsCorrect());
                
            }else if (firstTime)
            {
                firstTime = false;
                return (start(value) );
            }
            Console.Beep(5000, 500);
           return ("No Devices Found");
        }
        

    }
}
