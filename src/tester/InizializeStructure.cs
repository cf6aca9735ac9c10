/*
 * Resets the RDM link: both methods close the current communication through ThreadManagement, wait
 * one second and call GetRdmInit with 0, zero msb and lsb, and 50. inizialize waits 500 ms more
 * only when that call returns 1, while DmXrestart forces a garbage collection first and always
 * waits.
 */
using DMX_;
using System.Threading;

namespace Tester
{
    class InizializeStructure
    {
        private RDMfunctions myRDMfunctions = new RDMfunctions();
        private readonly uint lsb = 0x00000000;
        private readonly uint msb = 0x00000000;
        private ushort success = 0;

        public void inizialize( ThreadManagement myThread)
        {
            myThread.CloseComunication();
            Thread.Sleep(1000);
            if ((myRDMfunctions.GetRdmInit(0, msb, lsb, 50)) == 1)
            {
                Thread.Sleep(500);
            }

        }

        public void DmXrestart(ThreadManagement myThread)
        {
            System.GC.Collect();
            myThread.CloseComunication();
            Thread.Sleep(1000);
            myRDMfunctions.GetRdmInit(0, msb, lsb, 50);
            Thread.Sleep(1000);
            System.Console.WriteLine("Manca qualcosa");
            Thread.Sleep(500);
        }

    }
}
