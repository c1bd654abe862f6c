// Stands in for EO.Web's ProgressBar, a commercial ASP.NET control that runs a long task on the
// server and shows its progress. Here the bar renders a plain bar with a start button; the button
// posts back, the bar raises RunTask on the server, and the page comes back with the bar at the
// value and message the task last reported.
using System;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace EO.Web
{
    public delegate void ProgressTaskEventHandler(object sender, ProgressTaskEventArgs e);

    public class ProgressBar : WebControl, IPostBackEventHandler
    {
        public event ProgressTaskEventHandler RunTask;

        public int Maximum
        {
            get { return (int?)ViewState["Maximum"] ?? 100; }
            set { ViewState["Maximum"] = value; }
        }

        public int Value
        {
            get { return (int?)ViewState["Value"] ?? 0; }
            set { ViewState["Value"] = value; }
        }

        // The message the task gave with its last progress.
        public string Text
        {
            get { return (string)ViewState["Text"] ?? ""; }
            set { ViewState["Text"] = value; }
        }

        public string StartTaskText
        {
            get { return (string)ViewState["StartTaskText"] ?? "Start"; }
            set { ViewState["StartTaskText"] = value; }
        }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Div; }
        }

        public void RaisePostBackEvent(string eventArgument)
        {
            Value = 0;
            Text = "";
            OnRunTask(new ProgressTaskEventArgs(this));
        }

        protected virtual void OnRunTask(ProgressTaskEventArgs e)
        {
            if (RunTask != null)
                RunTask(this, e);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            int percent = Math.Min(Math.Max(Value * 100 / Math.Max(Maximum, 1), 0), 100);
            writer.AddStyleAttribute(HtmlTextWriterStyle.BorderStyle, "solid");
            writer.AddStyleAttribute(HtmlTextWriterStyle.BorderWidth, "1px");
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            writer.AddStyleAttribute(HtmlTextWriterStyle.Width, percent + "%");
            writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, "#5b9bd5");
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            writer.Write("&nbsp;");
            writer.RenderEndTag();
            writer.RenderEndTag();
            writer.RenderBeginTag(HtmlTextWriterTag.Span);
            writer.WriteEncodedText(Text);
            writer.RenderEndTag();
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "button");
            writer.AddAttribute(HtmlTextWriterAttribute.Value, StartTaskText);
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, Page.ClientScript.GetPostBackEventReference(this, ""));
            writer.RenderBeginTag(HtmlTextWriterTag.Input);
            writer.RenderEndTag();
        }
    }

    public class ProgressTaskEventArgs : EventArgs
    {
        private readonly ProgressBar bar;

        public ProgressTaskEventArgs(ProgressBar bar)
        {
            this.bar = bar;
        }

        // True when the browser that started the task has gone.
        public bool IsStopped
        {
            get { return bar.Page != null && !bar.Page.Response.IsClientConnected; }
        }

        public void UpdateProgress(int value, string extraData)
        {
            bar.Value = value;
            bar.Text = extraData ?? "";
        }
    }
}
