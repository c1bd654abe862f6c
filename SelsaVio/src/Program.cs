/*
 * Loads the system ini data, asks the native library whether this copy is registered, and runs
 * MainForm only when it is.
 */
using System;
using System.Windows.Forms;
using Dal;

namespace SelsaVio
{
    static class Program
    {
        /// <summary>
        /// Native registration check. Only a return value of 1 counts as registered.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("BISReg.dll", EntryPoint = "IsRegisterd", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        public static extern int IsRegisterd();
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            CommonClass.RefreshSystmIniData();

            try
            {
                // A failing native call, for example a missing DLL, goes to the catch and counts
                // as unregistered.
                CommonClass.Registerd = (IsRegisterd() == 1);
                if (!CommonClass.Registerd)
                    MessageBox.Show("Unregistered copy");
                else
                    SqliteHelper2.checkServerDBExistThread();
            }
            catch (Exception) {
                MessageBox.Show("Unregistered copy");
                CommonClass.Registerd = false;
            }
            // When unregistered, Main returns without opening a form, and the process ends.
            if (CommonClass.Registerd)
            {
                Application.EnableVisualStyles();
                Application.Run(new MainForm());
            }
        }
    }
}
