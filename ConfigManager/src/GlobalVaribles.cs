/*
 * Holds process-wide fonts for labels, buttons and check boxes, each filled on first read from a
 * shared default of Arial 9 point when no font was set.
 */
using System.Drawing;

namespace ConfigManager
{
    public class GlobalVaribles
    {
        private static Font labelFont = null;
        public static Font LabelFont
        {
            get 
            {
                // The fallback is stored in the field, so once read, LabelFont keeps that font
                // even if DefaultFont is replaced later.
                labelFont = labelFont ?? DefaultFont;
                return labelFont;
            }
            set
            {
                labelFont = value;
            }            
        }

        private static Font buttonFont = null;
        public static Font ButtonFont
        {
            get
            {
                // Falls back to the label font field, not the property, so it picks up a label
                // font only after LabelFont has been set or read.
                buttonFont = buttonFont ?? labelFont ?? DefaultFont;
                return buttonFont;
            }
            set
            {
                buttonFont = value;
            }
        }

        private static Font checkBoxFont = null;
        public static Font CheckBoxFont
        {
            get
            {
                checkBoxFont = checkBoxFont ?? DefaultFont;
                return checkBoxFont;
            }
            set
            {
                checkBoxFont = value;
            }
        }

        private static Font sysDefaultFont = null;
        public static Font DefaultFont
        {
            get
            {
                // Setting DefaultFont to null makes the next read create a fresh Arial 9 point
                // font.
                if (sysDefaultFont == null)
                {
                    sysDefaultFont = new Font("Arial", 9, GraphicsUnit.Point);
                }
                return sysDefaultFont;
            }
            set
            {
                sysDefaultFont = value;
            }
        }

        public static bool UseCustomizedFont = true;
    }

}
