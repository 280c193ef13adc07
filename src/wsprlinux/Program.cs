/*
 * Starts the Windows Forms application on a single-threaded apartment thread with visual styles
 * enabled, and runs Form1 as the main window.
 */
using System;
using System.Windows.Forms;

namespace wsprlinux
{
    static class Program
    {
        /// <summary>
        /// Der Haupteinstiegspunkt für die Anwendung.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new Form1());
        }
    }
}
