/*
 * Drives the fixture tester over the RDM bus and checks its rules. FixtureRunTests call
 * PaseoPixelTester directly and read back a trace file named through an environment variable.
 * Helper threads in these tests press Yes on the lamps dialog or change the unplugged mask once a
 * given line reaches the trace. FixtureRuleTests check the hex reader, device ordering and the
 * controller model table. Hex supplies a sample firmware image and writes it to a temporary file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using DMX_;
using Tester;
using Xunit;

// The runs share one bus (the enttec stand-in in the process), so they go one after another.
public class FixtureRunTests
{
    // Discovery, repeater mode, flashing of every fixture, addressing, re-discovery and
    // the sequence check, as the window's Start runs them.
    [Fact]
    public void FullRunFlashesEveryFixtureAndFindsTheAddressesInSequence()
    {
        // The trace variable is set before the run and cleared in finally, so later tests in the
        // process do not write into this file.
        string trace = Path.GetTempFileName();
        Environment.SetEnvironmentVariable("ENTTEC_TRACE", trace);
        Form1 form = new Form1();
        // These public fields are the inputs the window would supply, and the tester is handed
        // this form.
        form.checkBoxFlashing.Checked = true;
        form.textBoxPath.Text = Hex.Write(Hex.Firmware);
        try
        {
            // start is called on this thread, where the run asks its lamps question in a box;
            // AnswerYes presses Yes so the call can finish.
            using (AnswerYes())
                Assert.Equal("Procedure Executed Correctly",
                    new PaseoPixelTester(new ThreadManagement(), form, 1).start(1));
        }
        finally
        {
            Environment.SetEnvironmentVariable("ENTTEC_TRACE", null);
        }
        // Each trace line starts with the device ID followed by the action, and an address line
        // holds its number in the third space-separated field.
        string[] lines = File.ReadAllLines(trace);
        // The controller got 39, so its fixtures took 41, 43, ... 51 while it identified.
        Assert.Equal(new[] { 41, 43, 45, 47, 49, 51 },
            lines.Where(l => l.Contains(" address ")).Select(l => int.Parse(l.Split(' ')[2])));
        // Every other line is a flashing step; the expected list repeats the same seven steps for
        // devices ending 1 through 6, in order, so a skipped or reordered fixture fails.
        string[] flashing = lines.Where(l => !l.Contains(" address ")).ToArray();
        Assert.Equal(Enumerable.Range(1, 6).SelectMany(n => new[] {
            "bootloader on",
            "page 0000 64 bytes sum 8656",
            "page 0040 64 bytes sum 13384",
            "page 0080 64 bytes sum 15588",
            "eeprom 0000 8 bytes sum 612",
            "eeprom 0008 4 bytes sum 10",
            "bootloader off" }.Select(step => "45530001000" + n + " " + step)), flashing);
    }

    // Fixture 1 is unplugged once in its bootloader, so its pages fail 20 times in a row; it is
    // plugged back when fixture 2 enters its bootloader, and the fixtures after it are still flashed.
    [Fact]
    public void FlashingGoesOnAfterAFixtureFailsItsPages()
    {
        string trace = Path.GetTempFileName();
        Environment.SetEnvironmentVariable("ENTTEC_TRACE", trace);
        Form1 form = new Form1();
        form.checkBoxFlashing.Checked = true;
        form.textBoxPath.Text = Hex.Write(Hex.Firmware);
        try
        {
            // Each watcher polls the trace on its own background thread: the first unplugs fixture
            // 1 when its bootloader starts, the second sets mask 0 when fixture 2 reaches its
            // bootloader.
            using (AnswerYes())
            using (WhenTraced(trace, "455300010001 bootloader on", "1"))
            using (WhenTraced(trace, "455300010002 bootloader on", "0"))
                new PaseoPixelTester(new ThreadManagement(), form, 1).start(1);
        }
        finally
        {
            Environment.SetEnvironmentVariable("ENTTEC_TRACE", null);
            // The mask is cleared here too, since a watcher may have set it during the run.
            Environment.SetEnvironmentVariable("ENTTEC_UNPLUGGED", null);
        }
        string[] lines = File.ReadAllLines(trace);
        // The last page is the check: it is missing for fixture 1 and present for fixture 6.
        Assert.DoesNotContain("455300010001 page 0080 64 bytes sum 15588", lines);
        Assert.Contains("455300010006 page 0080 64 bytes sum 15588", lines);
    }

    // Discovery, and the fields Informations takes from DEVICE_INFO, also a 16-bit model ID.
    [Fact]
    public void DiscoveryFindsControllerAndFixturesWithTheirDeviceInfo()
    {
        ThreadManagement thread = new ThreadManagement();
        PaseoPixelTester tester = new PaseoPixelTester(thread, new Form1(), 1);
        // Seven devices: one controller and six fixtures, as the model and controller assertions
        // below confirm.
        Assert.Equal(7, tester.discoveryPaseo());

        string summary = "";
        List<Dispositivo> devices = new List<Dispositivo>();
        // summary is passed by ref and reused by the second read.
        new Informations().get(devices, 7, ref summary);
        List<Dispositivo> again = new List<Dispositivo>();
        try
        {
            // devices[6] is a fixture; 1024 does not fit in one byte, so reading it back shows the
            // model ID is taken as 16 bits, and finally restores 17.
            SetModel(devices[6].getDevID(), 1024);
            new Informations().get(again, 7, ref summary);
        }
        finally
        {
            SetModel(devices[6].getDevID(), 17);
            // The communication is closed in finally, so the bus is released even if a read
            // throws.
            thread.closeComunication();
        }
        Assert.Equal(1024, again[6].getDeviceModelID());
        // Index 0 has model 15, which the model table counts as a controller; the six 17s are not.
        Assert.Equal(new[] { 15, 17, 17, 17, 17, 17, 17 }, devices.Select(d => d.getDeviceModelID()));
        Assert.Equal(new[] { true, false, false, false, false, false, false }, devices.Select(d => d.isController()));
        Assert.Equal("455300010003", devices[3].getDeviceID());
        Assert.Equal("0100", devices[3].getRdmProtocolVersion());
        Assert.Equal(2, devices[3].getFootPrint());
        Assert.Equal(1, devices[3].getDMXstartAddress());
    }

    // Fixtures left at address 1 (never addressed) fail the sequence check.
    [Fact]
    public void AddressCheckFailsWhenTheFixturesAreNotInSequence()
    {
        // Only discovery runs here, so no fixture is addressed before the check.
        PaseoPixelTester tester = new PaseoPixelTester(new ThreadManagement(), new Form1(), 1);
        tester.discoveryPaseo();
        Assert.Equal("Wrong Addressing ", tester.checkIfAddressingIsCorrect());
    }

    // With every fixture unplugged, the controller is put into repeater mode twice at most.
    [Fact]
    public void DiscoveryEndsWhenTheFixturesStayUnplugged()
    {
        // The mask is set before the tester exists and cleared after the run, so only this test
        // sees every fixture unplugged.
        Environment.SetEnvironmentVariable("ENTTEC_UNPLUGGED", "63");
        ThreadManagement thread = new ThreadManagement();
        PaseoPixelTester tester = new PaseoPixelTester(thread, new Form1(), 1);
        // Discovery runs as a task so the test can bound it at 90 seconds; stop is then set so a
        // run still going returns and the second Wait can finish.
        Task<int> discovery = Task.Run(() => tester.discoveryPaseo());
        bool ended = discovery.Wait(TimeSpan.FromSeconds(90));
        tester.setStopThread(true);
        discovery.Wait();
        Environment.SetEnvironmentVariable("ENTTEC_UNPLUGGED", null);
        thread.closeComunication();
        Assert.True(ended);
        // Only the controller is found, so discovery reports one device.
        Assert.Equal(1, discovery.Result);
    }

    /// <summary>
    /// Stop is set before any call, and start, discovery and the address check are each expected to
    /// give their stopped result.
    /// </summary>
    [Fact]
    public void StopEndsTheRun()
    {
        PaseoPixelTester tester = new PaseoPixelTester(new ThreadManagement(), new Form1(), 1);
        tester.setStopThread(true);
        Assert.Equal("", tester.start(1));
        Assert.Equal(0, tester.discoveryPaseo());
        Assert.Equal("Thread Stopped", tester.checkIfAddressingIsCorrect());
    }

    // Sets ENTTEC_UNPLUGGED to mask once the trace has a line with text.
    static IDisposable WhenTraced(string trace, string text, string mask)
    {
        // The thread is a background thread, so a watcher still polling does not keep the test
        // process alive.
        CancellationTokenSource stop = new CancellationTokenSource();
        new Thread(() =>
        {
            // The whole trace is reread every 20 ms until the text appears; the mask is then set
            // once and the thread ends.
            while (!stop.IsCancellationRequested && !File.ReadAllText(trace).Contains(text))
                Thread.Sleep(20);
            if (!stop.IsCancellationRequested)
                Environment.SetEnvironmentVariable("ENTTEC_UNPLUGGED", mask);
        }) { IsBackground = true }.Start();
        return stop;
    }

    [DllImport("enttec.dll")]
    static extern void RDMSet(byte[] uid, int pid, byte length, byte[] data, byte[] reply, ref uint size,
        uint timeout, ushort subDevice, ref ushort type);

    // The model-ID set, with a 16-bit ID.
    static void SetModel(byte[] uid, int model)
    {
        uint size = 0;
        ushort type = 0;
        // The model goes high byte first, so 1024 is sent as 0x04, 0x00 and 17 as 0x00, 0x11; no
        // reply buffer is passed, and size and type are given by ref for the call to fill.
        RDMSet(uid, 0xF0CA, 2, new[] { (byte)(model >> 8), (byte)model }, null, ref size, 200, 0, ref type);
    }

    // Presses Yes on the "Are all the Lamps On?" box the run shows on this thread.
    static IDisposable AnswerYes()
    {
        CancellationTokenSource stop = new CancellationTokenSource();
        new Thread(() =>
        {
            while (!stop.IsCancellationRequested)
            {
                // Every half second, all open forms are scanned for a button captioned Yes.
                Thread.Sleep(500);
                try
                {
                    // ToArray takes a snapshot of OpenForms, so the loop does not walk a
                    // collection that changes as boxes open and close.
                    foreach (Form box in Application.OpenForms.Cast<Form>().ToArray())
                    {
                        Button yes = box.Controls.OfType<Button>().FirstOrDefault(b => b.Text == "Yes");
                        // PerformClick goes through BeginInvoke so it runs on the box's own
                        // thread, and BeginInvoke needs the window handle checked here.
                        if (yes != null && box.IsHandleCreated)
                            box.BeginInvoke(new Action(yes.PerformClick));
                    }
                }
                catch (InvalidOperationException)
                {
                    // The box opened or closed while the forms were read: look again.
                }
            }
        }) { IsBackground = true }.Start();
        return stop;
    }
}

public class FixtureRuleTests
{
    [Fact]
    public void HexFileFillsSixtyFourBytePagesAndKeepsEepromRecordsApart()
    {
        // The tester passed in has no thread manager and no form, and parsing still succeeds with
        // it.
        ManageHexFile file = new ManageHexFile(new PaseoPixelTester(null, null, 1));
        List<IntelHexPage> pages = file.ReadFileHex(Hex.Write(Hex.Firmware));

        // Each page start is rebuilt from bytes 2 and 3 of its offset, high byte first, giving
        // 0x00, 0x40 and 0x80.
        Assert.Equal(new[] { 0x00, 0x40, 0x80 }, pages.Select(p => p.GetOffset()[2] * 256 + p.GetOffset()[3]));
        Assert.All(pages, p => Assert.Equal(64, p.GetData().Length));
        Assert.Equal(Enumerable.Range(0, 32).Select(i => (byte)i), pages[0].GetData().Take(32));
        // Bytes that no record covers stay 0xFF, so page 0, filled by two 16-byte records, holds
        // 32 bytes of 0xFF after them.
        Assert.All(pages[0].GetData().Skip(32), b => Assert.Equal(0xFF, b));
        // The 8-byte record at 0x80 fills bytes 0 to 7 of page 2, and byte 8 is padding.
        Assert.Equal(new byte[] { 0xA0, 0xA7, 0xFF }, new[] { pages[2].GetData()[0], pages[2].GetData()[7], pages[2].GetData()[8] });

        // Records after the type-04 record are EEPROM data, trimmed to their own length.
        IntelHexPage[] eeprom = file.GetFileHex().Where(l => l.GetExtendedOffeset()[1] == 1).ToArray();
        // EEPROM lines are picked out by byte 1 of their extended offset being 1, and keep their
        // own lengths of 8 and 4.
        Assert.Equal(new[] { 8, 4 }, eeprom.Select(l => l.GetData().Length));
        Assert.Equal(new byte[] { 1, 2, 3, 4 }, eeprom[1].GetData());
    }

    [Fact]
    public void HexLineWithAWrongChecksumIsRejected()
    {
        string[] bad = (string[])Hex.Firmware.Clone();
        // Only the last two hex digits, the record's checksum byte, are replaced, so the parse
        // fails on the checksum alone.
        bad[1] = bad[1].Substring(0, bad[1].Length - 2) + "69";
        ManageHexFile file = new ManageHexFile(new PaseoPixelTester(null, null, 1));
        ArgumentException error = Assert.Throws<ArgumentException>(() => file.ReadFileHex(Hex.Write(bad)));
        // Only the start of the message is checked.
        Assert.StartsWith("Dati non corretti", error.Message);
    }

    // A record crossing from one 64-byte page into the next, and a 32-byte record.
    [Fact]
    public void HexFileTakesRecordsCrossingAPageAndLongRecords()
    {
        ManageHexFile file = new ManageHexFile(new PaseoPixelTester(null, null, 1));
        List<IntelHexPage> pages = file.ReadFileHex(Hex.Write(new[] {
            ":1000380038393A3B3C3D3E3F4041424344454647C0", ":00000001FF" }));
        // A 16-byte record at 0x38 (56) ends at 72, eight bytes past page 0, so two pages come
        // back and the bytes read in order across the split.
        Assert.Equal(2, pages.Count);
        Assert.Equal(Enumerable.Range(0x38, 16).Select(i => (byte)i), pages[0].GetData().Skip(0x38).Concat(pages[1].GetData().Take(8)));
        Assert.Equal(0xFF, pages[1].GetData()[8]);

        pages = file.ReadFileHex(Hex.Write(new[] {
            ":20000000000102030405060708090A0B0C0D0E0F101112131415161718191A1B1C1D1E1FF0", ":00000001FF" }));
        // A 32-byte record lands whole in page 0, with padding from byte 32 on.
        Assert.Equal(Enumerable.Range(0, 32).Select(i => (byte)i), pages[0].GetData().Take(32));
        Assert.Equal(0xFF, pages[0].GetData()[32]);
    }

    [Fact]
    public void OrderDevicesSortsByStartAddressKeepingEqualOnesInOrder()
    {
        List<Dispositivo> devices = new[] { 43, 39, 41, 41 }.Select(a =>
        {
            Dispositivo d = new Dispositivo();
            d.setDMXstartAddress(a);
            return d;
        }).ToList();
        // The first of the two 41s is held by reference so the test can show the sort keeps equal
        // addresses in their original order.
        Dispositivo first41 = devices[2];
        PaseoPixelTester.orderDevices(devices);
        Assert.Equal(new[] { 39, 41, 41, 43 }, devices.Select(d => d.getDMXstartAddress()));
        Assert.Same(first41, devices[1]);
    }

    [Fact]
    public void ModelTableMarksControllers()
    {
        // Of the models tried, only 14 and 15 count as controllers; 99, which is not in the table,
        // does not.
        Assert.Equal(new[] { false, true, true, false, false, false },
            new[] { 13, 14, 15, 16, 17, 99 }.Select(m =>
            {
                Dispositivo d = new Dispositivo();
                d.setDeviceModelID(m);
                return d.isController();
            }));
    }
}

/// <summary>
/// Holds the sample image and writes any set of lines to a temporary .hex file.
/// </summary>
static class Hex
{
    // Three flash pages (0x0000, 0x0040, 0x0080), then EEPROM records under a type-04 record.
    public static readonly string[] Firmware = {
        ":10000000000102030405060708090A0B0C0D0E0F78",
        ":10001000101112131415161718191A1B1C1D1E1F68",
        ":10004000404142434445464748494A4B4C4D4E4F38",
        ":08008000A0A1A2A3A4A5A6A75C",
        ":020000040001F9",
        ":08000000112233445566778894",
        ":0400080001020304EA",
        ":00000001FF" };

    public static string Write(string[] lines)
    {
        // A fresh GUID name on each call keeps files from different tests apart.
        string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".hex");
        // Lines are joined with CRLF, and the last line also ends with one.
        File.WriteAllText(path, string.Join("\r\n", lines) + "\r\n");
        return path;
    }
}
