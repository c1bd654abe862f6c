using System.ComponentModel;
using System.Windows.Forms;

namespace BaseControl
{
    /// <summary>
    /// The label the designer places as a component of its container.
    /// </summary>
    public class LabelX : Label
    {
        public LabelX()
        {
        }

        public LabelX(IContainer container)
        {
            container.Add(this);
        }
    }
}
