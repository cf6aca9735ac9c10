using System.Collections.Generic;
using System.Linq;
using DMX_;
using Tester;
using Xunit;

// The DMX_ library: its RDM wrappers on the enttec stand-in, and the helpers that read replies.
public class DmxLibraryTests
{
    // Each standard parameter goes out with its own data length (a wrong one gets a NACK, type 2),
    // and the queued message is read into the caller's buffer. The controller's values are put back.
    [Fact]
    public unsafe void StandardParametersAndTheQueuedMessageReachTheController()
    {
        byte[] uid = { 0x45, 0x53, 0, 0, 0, 1 };
        Dispositivo controller = new Dispositivo();
        fixed (byte* u = uid) controller.setDevID(u);
        List<Dispositivo> devices = new List<Dispositivo> { controller };
        RDMfunctions rdm = new RDMfunctions();
        ThreadManagement thread = new ThreadManagement();
        rdm.getRDMInit(0, 0, 0, 50);
        thread.startThread();
        byte[] reply = new byte[150];
        try
        {
            fixed (byte* p = uid)
            {
                Assert.Equal(0, rdm.setDevicePersonality(p, reply, new byte[] { 5 }));
                Assert.Equal(0, rdm.getDMXpersonality(p, reply));
                Assert.Equal(5, reply[0]);
                Assert.Equal(0, rdm.getDMXpersonalityDescription(p, reply, 5));
                Assert.Equal(5, reply[0]);
                Assert.Equal(0, rdm.setStartAddress(p, reply, new byte[] { 1, 44 }));
                Assert.Equal(300, rdm.getParameterValue(devices, 0, "F0", "2"));
                Assert.Equal(0, rdm.setIdentifyDevice(p, reply, new byte[] { 1 }));
                rdm.getIdentifyDevice(p, reply);
                Assert.Equal(1, reply[0]);
                // An empty queue answers with its 9-byte status record.
                Assert.Equal(9, rdm.getQuequeMessage(p, reply, 150));
            }
        }
        finally
        {
            fixed (byte* p = uid)
            {
                rdm.setIdentifyDevice(p, reply, new byte[] { 0 });
                rdm.setStartAddress(p, reply, new byte[] { 0, 1 });
                rdm.setDevicePersonality(p, reply, new byte[] { 1 });
            }
            thread.closeComunication();
        }
    }

    // Lamp state is a one-byte field; data types 5..8 are the 16- and 32-bit words of E1.20.
    [Fact]
    public void ReplyFieldsAndCodesAreReadAsRdmDefinesThem()
    {
        List<Dispositivo> devices = new List<Dispositivo> { new Dispositivo() };
        byte[] none = { 0xFF, 0xFF, 0xFF, 0xFF };
        Functions functions = new Functions();
        functions.setUpData(devices, 0, new byte[19], new byte[0], new byte[0], "", 0, none, none, none,
            new byte[] { 3 }, none, none, none, new byte[] { 0 }, none, none, new byte[] { 0 });
        Assert.Equal(3, devices[0].getLampState());
        Assert.Equal(new[] { "Array of Unsigned 16-bit Words", "Array of Signed 16-bit Words",
            "Array of Unsigned 32-bit Words", "Array of Signed 32-bit Words" },
            new[] { 5, 6, 7, 8 }.Select(functions.dataType));
    }
}
