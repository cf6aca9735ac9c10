/*
 * Turns on visual styles and GDI-based text rendering before any window is created, then runs
 * FormMain until it closes.
 */
using System;
using System.Windows.Forms;

namespace tester
{
    static class Program
    {
        /// <summary>
        /// アプリケーションのメイン エントリ ポイントです。
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new FormMain());
        }
    }
}
