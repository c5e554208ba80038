<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetupAndConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmSetupAndConfig))
        grpMain = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        btnCancel = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        btnPrev = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        btnNext = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        btnClose = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        hdrMain = New ComponentFactory.Krypton.Toolkit.KryptonHeader()
        KPMain = New ComponentFactory.Krypton.Toolkit.KryptonPalette(components)
        KryptonManager = New ComponentFactory.Krypton.Toolkit.KryptonManager(components)
        CType(grpMain, ComponentModel.ISupportInitialize).BeginInit()
        CType(grpMain.Panel, ComponentModel.ISupportInitialize).BeginInit()
        grpMain.Panel.SuspendLayout()
        grpMain.SuspendLayout()
        SuspendLayout()
        ' 
        ' grpMain
        ' 
        grpMain.AutoCollapseArrow = False
        grpMain.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {btnCancel, btnPrev, btnNext, btnClose})
        grpMain.Dock = DockStyle.Fill
        grpMain.HeaderStylePrimary = ComponentFactory.Krypton.Toolkit.HeaderStyle.Form
        grpMain.Location = New Point(0, 0)
        grpMain.Name = "grpMain"
        grpMain.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Silver
        grpMain.Panel.Controls.Add(hdrMain)
        grpMain.Size = New Size(666, 441)
        grpMain.StateCommon.Back.Color1 = Color.White
        grpMain.StateCommon.Border.DrawBorders =  CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or _
            ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        grpMain.StateCommon.Border.Rounding = 4
        grpMain.StateCommon.HeaderPrimary.Back.Color1 = Color.WhiteSmoke
        grpMain.StateCommon.HeaderPrimary.Back.Color2 = Color.Silver
        grpMain.StateCommon.HeaderPrimary.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.LinearVertical
        grpMain.StateCommon.HeaderPrimary.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False
        grpMain.StateCommon.HeaderPrimary.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        grpMain.StateCommon.HeaderPrimary.Content.ShortText.Font = New Font("Segoe UI Semibold", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        grpMain.StateCommon.OverlayHeaders = ComponentFactory.Krypton.Toolkit.InheritBool.False
        grpMain.TabIndex = 1
        grpMain.ValuesPrimary.Heading = "Migration Setup and Configuration Utility - Ellerix Inc."
        grpMain.ValuesPrimary.Image = Nothing
        grpMain.ValuesSecondary.Heading = ""
        ' 
        ' btnCancel
        ' 
        btnCancel.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Near
        btnCancel.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        btnCancel.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Standalone
        btnCancel.Text = "&Cancel"
        btnCancel.UniqueName = "E9A02B7BE5BC4808188C5FCBFDB56DE7"
        ' 
        ' btnPrev
        ' 
        btnPrev.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        btnPrev.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Standalone
        btnPrev.Text = "&Prev"
        btnPrev.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowLeft
        btnPrev.UniqueName = "0A29FC9CE1EC4286D488F5697A2FD473"
        btnPrev.Visible = False
        ' 
        ' btnNext
        ' 
        btnNext.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        btnNext.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Standalone
        btnNext.Text = "&Next"
        btnNext.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowRight
        btnNext.UniqueName = "42242C1E6F4546F3CE91B1FB2F36C50E"
        ' 
        ' btnClose
        ' 
        btnClose.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Far
        btnClose.HeaderLocation = ComponentFactory.Krypton.Toolkit.HeaderLocation.SecondaryHeader
        btnClose.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Standalone
        btnClose.Text = "&Close Wizard"
        btnClose.UniqueName = "DEFEAE4242C54258ABADDD29547FA3D2"
        btnClose.Visible = False
        ' 
        ' hdrMain
        ' 
        hdrMain.AutoSize = False
        hdrMain.Dock = DockStyle.Top
        hdrMain.HeaderStyle = ComponentFactory.Krypton.Toolkit.HeaderStyle.Form
        hdrMain.Location = New Point(0, 0)
        hdrMain.Name = "hdrMain"
        hdrMain.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2007Silver
        hdrMain.Size = New Size(664, 83)
        hdrMain.StateCommon.Back.Color1 = Color.FromArgb(CByte(201), CByte(201), CByte(201))
        hdrMain.StateCommon.Back.Color2 = Color.WhiteSmoke
        hdrMain.StateCommon.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.LinearLeftAndRight
        hdrMain.StateCommon.Border.Color1 = Color.FromArgb(CByte(64), CByte(64), CByte(64))
        hdrMain.StateCommon.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.RaisedForm
        hdrMain.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom
        hdrMain.StateCommon.Content.LongText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.True
        hdrMain.StateCommon.Content.LongText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        hdrMain.StateCommon.Content.LongText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        hdrMain.StateCommon.Content.Padding = New Padding(-1, -1, -1, 8)
        hdrMain.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        hdrMain.StateCommon.Content.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        hdrMain.TabIndex = 1
        hdrMain.Values.Heading = "This is where the purpose of the current wizard page goes"
        hdrMain.Values.Image = Nothing
        ' 
        ' frmSetupAndConfig
        ' 
        AutoScaleMode = AutoScaleMode.None
        BackColor = Color.FromArgb(CByte(255), CByte(128), CByte(0))
        ClientSize = New Size(666, 441)
        Controls.Add(grpMain)
        FormBorderStyle = FormBorderStyle.None
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Name = "frmSetupAndConfig"
        Text = "Migration Setup and Configuration Utility - Ellerix Inc."
        TransparencyKey = Color.FromArgb(CByte(255), CByte(128), CByte(0))
        CType(grpMain.Panel, ComponentModel.ISupportInitialize).EndInit()
        grpMain.Panel.ResumeLayout(False)
        CType(grpMain, ComponentModel.ISupportInitialize).EndInit()
        grpMain.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
    Private WithEvents grpMain As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents hdrMain As ComponentFactory.Krypton.Toolkit.KryptonHeader
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnPrev As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnNext As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Private WithEvents KPMain As ComponentFactory.Krypton.Toolkit.KryptonPalette
    Private WithEvents KryptonManager As ComponentFactory.Krypton.Toolkit.KryptonManager
    Friend WithEvents btnClose As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup

End Class
