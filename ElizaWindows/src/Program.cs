/*
 * Launches the desktop app by running MainForm through Eto's WinForms backend.
 */
using System;
using Eliza.Forms;

namespace Eliza.Windows
{
    class Program
    {
        /// <summary>
        /// WinForms requires a single-threaded apartment on its UI thread.
        /// </summary>
        [STAThread]
        public static void Main(string[] args)
        {
            new Eto.Forms.Application(Eto.Platforms.WinForms).Run(new MainForm());
        }
    }
}
