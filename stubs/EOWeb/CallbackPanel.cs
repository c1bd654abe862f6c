// Stands in for EO.Web's CallbackPanel, a commercial ASP.NET panel that refreshes its contents
// through a callback. Here the callback is a postback: `__doPostBack('<UniqueID>', parameter)`
// raises Execute on the server with that parameter, and the page comes back with the panel's
// contents and the handler's Data (rendered as the panel's data-callback attribute).
using System;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace EO.Web
{
    public delegate void CallbackEventHandler(object sender, CallbackEventArgs e);

    public class CallbackPanel : Panel, IPostBackEventHandler
    {
        public event CallbackEventHandler Execute;

        // The data the last Execute handler gave back.
        public string Data { get; private set; }

        public void RaisePostBackEvent(string eventArgument)
        {
            var e = new CallbackEventArgs(eventArgument);
            OnExecute(e);
            Data = e.Data;
        }

        protected virtual void OnExecute(CallbackEventArgs e)
        {
            if (Execute != null)
                Execute(this, e);
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            if (Data != null)
                writer.AddAttribute("data-callback", Data);
        }
    }

    public class CallbackEventArgs : EventArgs
    {
        public CallbackEventArgs(string parameter)
        {
            Parameter = parameter;
        }

        public string Parameter { get; private set; }

        public string Data { get; set; }
    }
}
