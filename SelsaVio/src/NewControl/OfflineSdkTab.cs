using System.Windows.Forms;

namespace SelsaVio.NewControl
{
    /// <summary>
    /// Page of the "Offline Bio" tab. MainForm only docks it into its tab page.
    /// </summary>
    public partial class OfflineSdkTab : UserControl
    {
        public OfflineSdkTab()
        {
            InitializeComponent();
        }
    }
}
