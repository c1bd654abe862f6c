// Stands in for FastReport.Web.WebReport, the commercial report engine's web control (not served by
// NuGet). A plain renderer: it holds a Report, registers the page's data source controls named in
// ReportDataSources into it, and renders the prepared report (once Show or ShowPrepared asked for
// it) as HTML tables, one per report page.
using System;
using System.Data;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace FastReport.Web
{
    public class WebReport : WebControl
    {
        private Report report;
        private string reportDataSources;

        public Report Report
        {
            get { return report ?? (report = new Report()); }
            set
            {
                report = value;
                RegisterDataSources();
            }
        }

        // The pages load the report themselves (LoadRep_2) and name its file or definition here too.
        public string ReportFile { get; set; }

        public string ReportResourceString { get; set; }

        // The IDs of the page's data source controls (separated by ';') whose data the report shows,
        // each registered under its ID.
        public string ReportDataSources
        {
            get { return reportDataSources; }
            set
            {
                reportDataSources = value;
                RegisterDataSources();
            }
        }

        protected override HtmlTextWriterTag TagKey
        {
            get { return HtmlTextWriterTag.Div; }
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            if (report == null || !report.IsShown)
                return;
            if ((RegisterDataSources() || report.PreparedPages == null) && !report.Prepare())
                return;
            foreach (PreparedPage page in report.PreparedPages)
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "fr-page");
                if (page.RightToLeft)
                    writer.AddAttribute(HtmlTextWriterAttribute.Dir, "rtl");
                writer.RenderBeginTag(HtmlTextWriterTag.Table);
                foreach (PreparedRow row in page.Rows)
                {
                    bool heading = row.Band.EndsWith("HeaderBand") || row.Band == "ReportTitleBand";
                    writer.AddAttribute(HtmlTextWriterAttribute.Class, row.Band);
                    writer.RenderBeginTag(HtmlTextWriterTag.Tr);
                    foreach (string cell in row.Cells)
                    {
                        writer.RenderBeginTag(heading ? HtmlTextWriterTag.Th : HtmlTextWriterTag.Td);
                        writer.Write(Page.Server.HtmlEncode(cell).Replace("\r\n", "<br />").Replace("\n", "<br />"));
                        writer.RenderEndTag();
                    }
                    writer.RenderEndTag();
                }
                writer.RenderEndTag();
            }
        }

        // Registers the data of each named data source control the report does not hold yet;
        // true when it registered any.
        private bool RegisterDataSources()
        {
            bool added = false;
            if (report == null || string.IsNullOrEmpty(reportDataSources) || Page == null)
                return false;
            foreach (string name in reportDataSources.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string id = name.Trim();
                var source = (NamingContainer.FindControl(id) ?? Page.FindControl(id)) as IDataSource;
                if (source == null || report.IsRegistered(id))
                    continue;
                source.GetView("").Select(DataSourceSelectArguments.Empty, data =>
                {
                    DataTable table = data is DataView ? ((DataView)data).ToTable() : data as DataTable;
                    if (table != null)
                    {
                        report.RegisterData(table, id);
                        added = true;
                    }
                });
            }
            return added;
        }
    }
}
