/*
 * Runs RDM discovery: it restarts the link through InizializeStructure, then calls getRDMdiscovery
 * with the pinned 4096-byte message buffer, passing 0 on the first call and 1 afterwards, and
 * returns getDeviceCount once the loop stops.
 */
namespace Tester
{
    class Discovery
    {
        private DMX_.RDMfunctions myRDMfunctions = new DMX_.RDMfunctions();

        private int count;
        private int numDevices;
        private byte[] message = new byte[4096];
        InizializeStructure myStructure = new InizializeStructure();

        public unsafe Discovery()
        {
        }
        public unsafe int start(ThreadManagement myThread)
        {
            fixed (byte* c = message)
            {
            count = 0;
            byte _discovery_finished = 0;
            myStructure.inizialize(myThread);

            // The loop ends when a call returns 0 or when the native side sets _discovery_finished
            // to 1 through its pointer; the flag is checked before each call, so it takes effect
            // one pass later.
            do
            {
                if (_discovery_finished == 1)
                    break;

                if (count == 0)
                {
                    numDevices = myRDMfunctions.getRDMdiscovery(0, &_discovery_finished, c);

                }
                else
                {
                    numDevices = myRDMfunctions.getRDMdiscovery(1, &_discovery_finished, c);
                }
                count++;
            } while (numDevices != 0);

            return myRDMfunctions.getDeviceCount();
                
            }
        }
    }
}
