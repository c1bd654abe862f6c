using System;
using System.Windows.Forms;
using Dal;

namespace Dialog
{
    /// <summary>
    /// Registration of an unregistered copy: Program first tries the stored activation data, and
    /// shows this dialog, where the user enters a key, only when that fails.
    /// </summary>
    public partial class FormRegister : Form
    {
        private int _days = 0;
        private string _regUrl = "";

        public FormRegister()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Reads the stored activation data from section [Register] of PushGrServerInfo.ini beside
        /// the program: Active (1 = activated), Days and RegUrl.
        /// </summary>
        public void LoadRegINIData(ref bool active, ref int days, ref string regUrl)
        {
            string sPath = CommonClass.ExeFolder + "\\PushGrServerInfo.ini";
            active = IniFileHelper.ReadValue("Register", "Active", sPath, "0") == "1";
            days = Utils.Tools.TryConvertToInt32(IniFileHelper.ReadValue("Register", "Days", sPath, "0"), 0);
            regUrl = IniFileHelper.ReadValue("Register", "RegUrl", sPath, "");
            _days = days;
            _regUrl = regUrl;
        }

        /// <summary>
        /// A copy is registered only when the maker's registration server at regUrl confirms its
        /// activation or key. That server and the maker's keys are not part of this program, so
        /// nothing is confirmed: the copy stays unregistered and the dialog says so.
        /// </summary>
        public bool CheckRegistration(bool active, int days, string regUrl, int flag1, int flag2)
        {
            CommonClass.Registerd = false;
            lblMessage.Text = "Registration refused: this copy is not registered.";
            return CommonClass.Registerd;
        }

        private void btnRegister_Click(object sender, EventArgs e)
        {
            if (txtKey.Text.Trim() == "")
            {
                lblMessage.Text = "Please enter the registration key.";
                return;
            }
            CheckRegistration(true, _days, _regUrl, 0, 0);
            // Program reads CommonClass.Registerd again once the dialog is closed.
            if (CommonClass.Registerd)
                Close();
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
