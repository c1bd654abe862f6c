using System.Windows.Forms;

namespace Access
{
    /// <summary>
    /// The main window: it hosts the program's screen, the time zones per database (UCTimeZone).
    /// </summary>
    public partial class FormMain : Form
    {
        public FormMain()
        {
            InitializeComponent();
        }
    }
}
