/*
 * Starts the desktop application by loading system INI data and asking a native library whether
 * this copy is registered. If it is not, it checks the registration form's stored data silently
 * and shows the form only if that check also fails. Only a registered run starts the server
 * database check, loads site settings, applies the configured language and runs the main form;
 * otherwise the application exits.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Access
{
    static class Program
    {
        /// <summary>
        /// Native export called with the Cdecl convention; only a return of 1 counts as registered.
        /// </summary>
        [DllImport("BISReg.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern int IsRegisterd();

        /// <summary>
        /// 应用程序的主入口点。
        /// </summary>
        [STAThread]
        static void Main()
        {
            Dal.CommonClass.RefreshSystmIniData();
            // Any exception in this block, including a failure to load or call the native library,
            // lands in the catch and leaves the copy unregistered.
            try
            {
                Dal.CommonClass.Registerd = (IsRegisterd() == 1);
                AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandleException);
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);

                if (!Dal.CommonClass.Registerd)
                {
                    Dialog.FormRegister f = new Dialog.FormRegister();
                    bool active = false;
                    int days = 0;
                    string regUrl = "";
                    f.LoadRegINIData(ref active, ref days, ref regUrl);
                    // The dialog appears only when the stored data fails; the flag is read again
                    // afterwards, so its value once the dialog closes decides the outcome.
                    Dal.CommonClass.Registerd = f.CheckRegistration(active, days, regUrl, 0, 0);
                    if (!Dal.CommonClass.Registerd)
                        f.ShowDialog();
                    if (Dal.CommonClass.Registerd)
                    {
                        // Iservermode copies StandAloneADMS, so both end up false here.
                        Dal.CommonClass.StandAloneADMS = false;
                        Dal.CommonClass.gConnRec.fullmode = true;
                        Dal.CommonClass.gConnRec.Iservermode = Dal.CommonClass.StandAloneADMS;
                    }
                    f.Close();
                }
            }
            catch (Exception)
            {
                MessageBox.Show("Unregistered copy");
                Dal.CommonClass.Registerd = false;
            }

            if (Dal.CommonClass.Registerd)
            {
                Dal.SqliteHelper2.checkServerDBExistThread();
                // Site settings must load before LoadLanguage, which reads the language from them.
                InitSys();
                LoadLanguage();

                Application.Run(new FormMain());

            }
            else
                Application.Exit();
        }

        static void CurrentDomain_UnhandleException(object sender, UnhandledExceptionEventArgs e)
        {
            // The full exception text is logged before it is shown.
            Utils.Log.WriteLogs(e.ExceptionObject.ToString());
            MessageBox.Show(e.ExceptionObject.ToString());
        }

        static void InitSys()
        {
            ConfigManager.AppSite.Instance.Load();
        }

        public static void LoadLanguage()
        {
            string language = ConfigManager.AppSite.Instance.Language;
            ConfigManager.LanguageHelper.Lang = language;
            ConfigManager.LanguageHelper.Load();
        }
    }
    public class ServerInfo
    {
        public const string VERSION = "5.0.26";
        public const string PushVERSION = "3.1.0";//push对应的服务器版本
        public const string ServerVersion = "3.1.1";
        public const string ServerName = "ADMS";
        public const string PushProtVer = "3.2.0";//通讯协议版本
        public const string PushOptionsFlag = "1";
    }

}
