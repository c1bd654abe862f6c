// Stands in for FastReport.Report, the commercial report engine (not served by NuGet). A plain
// engine: it loads a report file (.frx, XML), takes the tables and parameter values it is given,
// and Prepare fills the report's bands into rows of text that WebReport shows as an HTML table.
//
// The report file it reads:
//   <Report>
//     <ReportPage Name="Page1" RightToLeft="[IsArabic]">  one table per page, right to left
//                                                        when RightToLeft gives "True"
//       <ReportTitleBand>, <PageHeaderBand>, <ColumnHeaderBand>   printed once
//       <GroupHeaderBand Condition="[db.Dept]">        printed when the condition's value changes
//         <DataBand DataSource="db"> ... </DataBand>   over the rows of its group
//         <GroupFooterBand/>
//       </GroupHeaderBand>
//       <DataBand DataSource="db">                     once per row of the registered table "db"
//         <DataHeaderBand/> <DataFooterBand/>          before and after the rows
//       </DataBand>
//       <ColumnFooterBand>, <ReportSummaryBand>, <PageFooterBand>  printed once
//     </ReportPage>
//   </Report>
// Each band's TextObject elements (ordered by Left) give the cells of its row. In a Text,
// [source.Column] is that column of the current row of a registered table, [Name] a parameter's
// value, [Date] today, [Row#] the row's number in its data band; other elements are ignored.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;

namespace FastReport
{
    public class Report
    {
        private static readonly Regex Expression = new Regex(@"\[([^\[\]]+)\]");

        private readonly Dictionary<string, DataTable> data = new Dictionary<string, DataTable>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, object> parameters = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, DataRow> currentRows = new Dictionary<string, DataRow>(StringComparer.OrdinalIgnoreCase);
        private XmlDocument definition;
        private int rowNumber;

        // True once Show or ShowPrepared asked for the prepared report to be shown.
        public bool IsShown { get; private set; }

        // The prepared report: per page, its rows of cells.
        public List<PreparedPage> PreparedPages { get; private set; }

        public void Load(string fileName)
        {
            var doc = new XmlDocument();
            doc.Load(fileName);
            SetDefinition(doc);
        }

        public void RegisterData(DataTable table, string name)
        {
            data[name] = table;
            PreparedPages = null;
        }

        public bool IsRegistered(string name)
        {
            return data.ContainsKey(name);
        }

        public void SetParameterValue(string name, object value)
        {
            parameters[name] = value;
            PreparedPages = null;
        }

        public bool Prepare()
        {
            PreparedPages = null;
            if (definition == null)
                return false;
            currentRows.Clear();
            var pages = new List<PreparedPage>();
            foreach (XmlElement page in definition.DocumentElement.GetElementsByTagName("ReportPage"))
            {
                bool rightToLeft;
                bool.TryParse(Evaluate(page.GetAttribute("RightToLeft")), out rightToLeft);
                var prepared = new PreparedPage { Name = page.GetAttribute("Name"), RightToLeft = rightToLeft };
                foreach (XmlElement band in page.ChildNodes.OfType<XmlElement>())
                    RunBand(band, prepared.Rows);
                pages.Add(prepared);
            }
            PreparedPages = pages;
            return true;
        }

        public void Show()
        {
            IsShown = Prepare();
        }

        public void ShowPrepared()
        {
            IsShown = PreparedPages != null;
        }

        private void SetDefinition(XmlDocument doc)
        {
            if (doc.DocumentElement == null || doc.DocumentElement.Name != "Report")
                throw new FormatException("Not a report file.");
            definition = doc;
            PreparedPages = null;
            IsShown = false;
        }

        private void RunBand(XmlElement band, List<PreparedRow> rows)
        {
            switch (band.Name)
            {
                case "DataBand":
                    RunDataBand(band, Rows(band), rows);
                    break;
                case "GroupHeaderBand":
                    RunGroup(band, rows);
                    break;
                case "ReportTitleBand":
                case "PageHeaderBand":
                case "ColumnHeaderBand":
                case "ColumnFooterBand":
                case "ReportSummaryBand":
                case "PageFooterBand":
                    Emit(band, rows);
                    break;
            }
        }

        private void RunDataBand(XmlElement band, IEnumerable<DataRow> source, List<PreparedRow> rows)
        {
            string name = band.GetAttribute("DataSource");
            EmitChild(band, "DataHeaderBand", rows);
            rowNumber = 0;
            foreach (DataRow row in source)
            {
                currentRows[name] = row;
                rowNumber++;
                Emit(band, rows);
            }
            EmitChild(band, "DataFooterBand", rows);
        }

        private void RunGroup(XmlElement group, List<PreparedRow> rows)
        {
            XmlElement band = group.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.Name == "DataBand");
            if (band == null)
                return;
            string name = band.GetAttribute("DataSource");
            string condition = group.GetAttribute("Condition");
            List<DataRow> source = Rows(band).ToList();
            int start = 0;
            while (start < source.Count)
            {
                string value = ValueOf(condition, name, source[start]);
                int end = start + 1;
                while (end < source.Count && ValueOf(condition, name, source[end]) == value)
                    end++;
                currentRows[name] = source[start];
                Emit(group, rows);
                RunDataBand(band, source.Skip(start).Take(end - start), rows);
                EmitChild(group, "GroupFooterBand", rows);
                start = end;
            }
        }

        private string ValueOf(string text, string name, DataRow row)
        {
            currentRows[name] = row;
            return Evaluate(text);
        }

        private IEnumerable<DataRow> Rows(XmlElement band)
        {
            DataTable table;
            if (data.TryGetValue(band.GetAttribute("DataSource"), out table))
                return table.Rows.Cast<DataRow>();
            return Enumerable.Empty<DataRow>();
        }

        private void EmitChild(XmlElement band, string childName, List<PreparedRow> rows)
        {
            foreach (XmlElement child in band.ChildNodes.OfType<XmlElement>().Where(e => e.Name == childName))
                Emit(child, rows);
        }

        private void Emit(XmlElement band, List<PreparedRow> rows)
        {
            var row = new PreparedRow { Band = band.Name };
            IEnumerable<XmlElement> texts = band.ChildNodes.OfType<XmlElement>()
                .Where(e => e.Name == "TextObject")
                .OrderBy(e => Number(e.GetAttribute("Left")));
            foreach (XmlElement text in texts)
                row.Cells.Add(Evaluate(text.GetAttribute("Text")));
            if (row.Cells.Count > 0)
                rows.Add(row);
        }

        private string Evaluate(string text)
        {
            return Expression.Replace(text, m => Format(Value(m.Groups[1].Value.Trim())));
        }

        private object Value(string expression)
        {
            object value;
            if (parameters.TryGetValue(expression, out value))
                return value;
            if (expression == "Date")
                return DateTime.Today;
            if (expression == "Row#")
                return rowNumber;
            int dot = expression.IndexOf('.');
            DataTable table;
            if (dot > 0 && data.TryGetValue(expression.Substring(0, dot), out table))
            {
                string column = expression.Substring(dot + 1);
                DataRow row;
                if (!currentRows.TryGetValue(expression.Substring(0, dot), out row))
                    row = table.Rows.Count > 0 ? table.Rows[0] : null;
                if (row != null && table.Columns.Contains(column))
                    return row[column];
            }
            return null;
        }

        private static string Format(object value)
        {
            if (value == null || value == DBNull.Value)
                return "";
            if (value is DateTime)
            {
                var date = (DateTime)value;
                return date.TimeOfDay == TimeSpan.Zero ? date.ToShortDateString() : date.ToString(CultureInfo.CurrentCulture);
            }
            return Convert.ToString(value, CultureInfo.CurrentCulture);
        }

        private static double Number(string s)
        {
            double d;
            return double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? d : 0;
        }
    }

    public class PreparedPage
    {
        public string Name { get; set; }

        public bool RightToLeft { get; set; }

        public List<PreparedRow> Rows { get; } = new List<PreparedRow>();
    }

    public class PreparedRow
    {
        // The kind of band the row came from, e.g. "DataBand".
        public string Band { get; set; }

        public List<string> Cells { get; } = new List<string>();
    }
}
