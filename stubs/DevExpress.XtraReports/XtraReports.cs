// Stand-in for the report library's report and preview classes (DevExpress.XtraReports.UI, DevExpress.XtraPrinting): a report's data rows shown in a plain WinForms grid window.
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraPrinting;

namespace DevExpress.XtraReports.UI
{
    /// <summary>
    /// CreateDocument passes DataSource to the PrintingSystem, and the preview grid binds to it on
    /// load. DevExpress instead renders laid-out report pages.
    /// </summary>
    public class XtraReport : Component
    {
        public object DataSource { get; set; }
        public PrintingSystem PrintingSystem { get; } = new PrintingSystem();
        public void CreateDocument() => PrintingSystem.Document = DataSource;
    }
}

namespace DevExpress.XtraPrinting
{
    public class PrintingSystem
    {
        public object Document { get; set; }
    }
}

namespace DevExpress.XtraPrinting.Preview
{
    public class PrintControl : DataGridView
    {
        public PrintControl() { Dock = DockStyle.Fill; ReadOnly = true; AllowUserToAddRows = false; }
        public PrintingSystem PrintingSystem { get; set; }
        public bool ShowPageMargins { get; set; }
    }

    public class PrintPreviewFormEx : Form
    {
        public PrintPreviewFormEx() { Width = 900; Height = 600; Controls.Add(PrintControl); }
        public PrintControl PrintControl { get; } = new PrintControl();

        protected override void OnLoad(System.EventArgs e)
        {
            PrintControl.DataSource = PrintControl.PrintingSystem?.Document;
            base.OnLoad(e);
        }
    }
}
