/*
 * Runs two background loops that repeatedly call the RDM library's tick and comms functions, on
 * threads created through RDMfunctions, and stops them by setting closeThread and closing the
 * port. threadActive is the guard: startThread and StartThread do nothing while the loops are
 * marked active, and closeComunication does nothing when they are not. PaseoPixelTester calls
 * startThread before reading device information, and closeComunication before each rediscovery and
 * at the end of the address check.
 */
using System;
using System.Threading;
using DMX_;
namespace Tester
{
    class ThreadManagement
    {
        private RDMfunctions myRDMfunctions = new RDMfunctions();

        /// <summary>
        /// Polled on every pass by each loop; once it is true, each loop exits after its current
        /// sleep.
        /// </summary>
        bool closeThread;
        uint tickThread;
        uint commThread;
        ThreadStart tickStart, commsStart;
        bool threadActive;
        uint lpThreadID;
        readonly uint lpThreadId;

        /// <summary>
        /// closeThread is raised and threadActive cleared, so the loops stop and the next
        /// startThread creates new ones; when nothing runs, the port is left alone.
        /// </summary>
        public void closeComunication()
        {
            if (threadActive)
            {

                closeThread = true;
                myRDMfunctions.setClosePort();
                myRDMfunctions.setClosePort();
                threadActive = false;
                
            }
        }

        /// <summary>
        /// Unlike closeComunication, this closes the port even when no loops are active.
        /// </summary>
        public void CloseComunication()
        {

            myRDMfunctions.SetClosePort();
            if (!threadActive)
            {
                   return;
            }
            closeThread = true;
            myRDMfunctions.SetClosePort();
            threadActive = false;


        }

    
        public void StartThread()
        {
            if (!threadActive)
            {
                closeThread = false;
                tickThread = myRDMfunctions.CreateThread(new ThreadStart(TickFun), lpThreadId); // RDM Tick
                myRDMfunctions.CreateThread(new ThreadStart(CommsFunc), lpThreadId);
                threadActive = true;
            }
        }

        /// <summary>
        /// Access violations from the comms call are logged, and the loop carries on.
        /// </summary>
        public void CommsFunc()
        {
            while (!closeThread)
            {
                try
                {
                    myRDMfunctions.useRDMComms();
                }
                catch (AccessViolationException  ex)
                {
                    Console.WriteLine(" "+ex.ToString());
                }
                Thread.Sleep(10);
            }
        }

        /// <summary>
        /// Ticks every 1 ms, where tickFun waits 2 ms.
        /// </summary>
        public void TickFun()
        {
            while (!closeThread)
            {
                myRDMfunctions.useRDMTick();
                Thread.Sleep(1);
            }
        }

        public bool getThreadActive()
        {
            return threadActive;
        }

        /// <summary>
        /// Changes the guard only; no loop is started or stopped.
        /// </summary>
        public void setThreadActive(bool threadActive)
        {
            this.threadActive = threadActive;
        }

        public bool getCloseThread()
        {
            return closeThread;
        }

        public void setCloseThread(bool closeThread)
        { 
            this.closeThread = closeThread;
	    }

        //Thread function
        public void tickFun()
        {
            while (!closeThread)
            {
                myRDMfunctions.useRDMTick();
                Thread.Sleep(2);
            }
        }

        /// <summary>
        /// Like CommsFunc, access violations are logged and the loop goes on after its 10 ms
        /// sleep.
        /// </summary>
        public void commsFunc()
        {
            
            while (!closeThread)
            {
                try {
                    
                    myRDMfunctions.useRDMComms();
               
                    Thread.Sleep(10);
                }
                catch (AccessViolationException ex)
                {
                    Console.WriteLine(" " + ex.ToString());
                    Thread.Sleep(10);
                }
            }
        }

        /// <summary>
        /// closeThread is cleared before the loops are created, or they would exit at once after an
        /// earlier close; the returned IDs are kept in tickThread and commThread.
        /// </summary>
        public void startThread()
        {
            if (!threadActive)
            {
                closeThread = false;
                tickThread = myRDMfunctions.createThread(tickStart = new ThreadStart(tickFun), lpThreadID); // RDM Tick
                commThread = myRDMfunctions.createThread(commsStart = new ThreadStart(commsFunc), lpThreadID);
                threadActive = true;
            }
        }
    }
}
