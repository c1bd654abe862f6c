// Stands in for AjaxControlToolkit.CalendarExtender, the pop-up calendar attached to a date text box.
// No client script here: the box stays a plain text box, and the extender shows the date format
// the box expects as the box's placeholder.
using System;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    [TargetControlType(typeof(TextBox))]
    public class CalendarExtender : Control
    {
        [IDReferenceProperty(typeof(TextBox))]
        public string TargetControlID { get; set; }

        public string PopupButtonID { get; set; }

        public string Format { get; set; }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            var box = NamingContainer.FindControl(TargetControlID ?? "") as TextBox;
            if (box != null && !string.IsNullOrEmpty(Format))
                box.Attributes["placeholder"] = Format;
        }
    }
}
