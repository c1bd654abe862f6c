using System.ComponentModel;
using System.Windows.Forms;

namespace BaseControl
{
    /// <summary>
    /// The combo box the designer places as a component of its container.
    /// </summary>
    public class ComboBoxX : ComboBox
    {
        public ComboBoxX()
        {
        }

        public ComboBoxX(IContainer container)
        {
            container.Add(this);
        }
    }
}
