// Stand-in for the WinForms report viewer (Microsoft.Reporting.WinForms): shows each bound data source's rows in a grid and renders them as a plain-text PDF.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace Microsoft.Reporting.WinForms
{
    /// <summary>
    /// Imitates the report viewer: LocalReport gathers data sources and parameters, Render writes a
    /// heading and each source's rows as text lines into a hand-built Courier PDF of 55 lines per
    /// page, and RefreshReport shows one read-only grid tab per source under the same heading.
    /// </summary>
    public enum ZoomMode { PageWidth }

    public class ReportDataSource
    {
        public string Name { get; set; }
        public object Value { get; set; }
    }

    public class ReportParameter
    {
        public ReportParameter(string name, string value) { Name = name; Value = value; }
        public string Name { get; }
        public string Value { get; }
    }

    public class LocalReport
    {
        internal readonly Dictionary<string, string> Parameters = new Dictionary<string, string>();
        public List<ReportDataSource> DataSources { get; } = new List<ReportDataSource>();
        public string DisplayName { get; set; }
        public string ReportEmbeddedResource { get; set; }

        public void SetParameters(IEnumerable<ReportParameter> parameters)
        {
            foreach (var p in parameters) Parameters[p.Name] = p.Value;
        }

        internal string Heading => string.Join("   ", new[] { DisplayName }.Concat(Parameters.Select(p => p.Key + ": " + p.Value)));

        /// <summary>
        /// The library renders the embedded report definition in the requested format, but this
        /// stub ignores format, deviceInfo and ReportEmbeddedResource and always returns a PDF.
        /// </summary>
        public byte[] Render(string format, string deviceInfo, out string mimeType, out string encoding, out string fileNameExtension, out string[] streams, out object[] warnings)
        {
            mimeType = "application/pdf"; encoding = null; fileNameExtension = "pdf"; streams = new string[0]; warnings = new object[0];
            var lines = new List<string> { Heading };
            foreach (var ds in DataSources)
            {
                var props = ListBindingHelper.GetListItemProperties(ds.Value).Cast<PropertyDescriptor>().ToList();
                lines.Add("");
                lines.Add(ds.Name);
                lines.Add(string.Join(" | ", props.Select(p => p.Name)));
                foreach (var row in ListBindingHelper.GetList(ds.Value) as System.Collections.IList ?? new object[0])
                    lines.Add(string.Join(" | ", props.Select(p => Convert.ToString(p.GetValue(row)))));
            }
            return Pdf(lines);
        }

        private static byte[] Pdf(List<string> lines)
        {
            const int perPage = 55;
            int pages = Math.Max(1, (lines.Count + perPage - 1) / perPage);
            var objs = new List<string> { "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Count " + pages + " /Kids [" + string.Join(" ", Enumerable.Range(0, pages).Select(i => (4 + 2 * i) + " 0 R")) + "] >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Courier >>" };
            for (int i = 0; i < pages; i++)
            {
                var text = string.Concat(lines.Skip(i * perPage).Take(perPage).Select(l => "(" + l.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)") + ") '\n"));
                var content = "BT /F1 8 Tf 10 TL 20 600 Td\n" + text + "ET";
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 792 612] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (5 + 2 * i) + " 0 R >>");
                objs.Add("<< /Length " + content.Length + " >>\nstream\n" + content + "\nendstream");
            }
            var sb = new StringBuilder("%PDF-1.4\n");
            var offsets = new List<int>();
            for (int i = 0; i < objs.Count; i++) { offsets.Add(sb.Length); sb.Append(i + 1).Append(" 0 obj\n").Append(objs[i]).Append("\nendobj\n"); }
            int xref = sb.Length;
            sb.Append("xref\n0 ").Append(objs.Count + 1).Append("\n0000000000 65535 f \n");
            foreach (var o in offsets) sb.Append(o.ToString("D10")).Append(" 00000 n \n");
            sb.Append("trailer\n<< /Size ").Append(objs.Count + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            return Encoding.GetEncoding(28591).GetBytes(sb.ToString());
        }
    }

    public class ReportViewer : UserControl
    {
        public LocalReport LocalReport { get; } = new LocalReport();
        public bool PromptAreaCollapsed { get; set; }
        public bool ShowCredentialPrompts { get; set; }
        public bool ShowParameterPrompts { get; set; }
        public bool ShowPromptAreaButton { get; set; }
        public bool ShowRefreshButton { get; set; }
        public ZoomMode ZoomMode { get; set; }

        public void RefreshReport()
        {
            Controls.Clear();
            var tabs = new TabControl { Dock = DockStyle.Fill };
            foreach (var ds in LocalReport.DataSources)
            {
                var page = new TabPage(ds.Name);
                page.Controls.Add(new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, DataSource = ds.Value });
                tabs.TabPages.Add(page);
            }
            Controls.Add(tabs);
            Controls.Add(new Label { Dock = DockStyle.Top, Text = LocalReport.Heading });
        }
    }
}
