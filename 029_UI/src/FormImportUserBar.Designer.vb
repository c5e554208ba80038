<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImportUserBar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImportUserBar))
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.butPause = New Infragistics.Win.Misc.UltraButton
        Me.lblTotal = New Infragistics.Win.Misc.UltraLabel
        Me.lblSuccess = New Infragistics.Win.Misc.UltraLabel
        Me.lblFailure = New Infragistics.Win.Misc.UltraLabel
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraGroupBox1
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance1.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered
        Me.UltraGroupBox1.Appearance = Appearance1
        Me.UltraGroupBox1.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Rounded4
        Me.UltraGroupBox1.Controls.Add(Me.ProgressBar1)
        Me.UltraGroupBox1.Controls.Add(Me.butPause)
        Me.UltraGroupBox1.Controls.Add(Me.lblTotal)
        Me.UltraGroupBox1.Controls.Add(Me.lblSuccess)
        Me.UltraGroupBox1.Controls.Add(Me.lblFailure)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(493, 214)
        Me.UltraGroupBox1.TabIndex = 110
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 138)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(468, 23)
        Me.ProgressBar1.TabIndex = 115
        '
        'butPause
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Me.butPause.Appearance = Appearance2
        Me.butPause.Location = New System.Drawing.Point(399, 179)
        Me.butPause.Name = "butPause"
        Me.butPause.Size = New System.Drawing.Size(84, 23)
        Me.butPause.TabIndex = 114
        Me.butPause.Text = "Ok"
        '
        'lblTotal
        '
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Appearance3.ForeColor = System.Drawing.Color.Black
        Appearance3.Image = CType(resources.GetObject("Appearance3.Image"), Object)
        Appearance3.TextVAlignAsString = "Middle"
        Me.lblTotal.Appearance = Appearance3
        Me.lblTotal.Location = New System.Drawing.Point(15, 27)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(174, 23)
        Me.lblTotal.TabIndex = 113
        Me.lblTotal.Text = "Total Recipients :"
        '
        'lblSuccess
        '
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Appearance4.ForeColor = System.Drawing.Color.Black
        Appearance4.Image = CType(resources.GetObject("Appearance4.Image"), Object)
        Appearance4.TextVAlignAsString = "Middle"
        Me.lblSuccess.Appearance = Appearance4
        Me.lblSuccess.Location = New System.Drawing.Point(15, 61)
        Me.lblSuccess.Name = "lblSuccess"
        Me.lblSuccess.Size = New System.Drawing.Size(468, 23)
        Me.lblSuccess.TabIndex = 112
        Me.lblSuccess.Text = "Total Recipients that matched successfully : 0"
        '
        'lblFailure
        '
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Appearance5.ForeColor = System.Drawing.Color.Black
        Appearance5.Image = CType(resources.GetObject("Appearance5.Image"), Object)
        Appearance5.TextVAlignAsString = "Middle"
        Me.lblFailure.Appearance = Appearance5
        Me.lblFailure.Location = New System.Drawing.Point(15, 94)
        Me.lblFailure.Name = "lblFailure"
        Me.lblFailure.Size = New System.Drawing.Size(468, 23)
        Me.lblFailure.TabIndex = 111
        Me.lblFailure.Text = "Total Recipients that failed matching : 0"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'FormImportUserBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(493, 214)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormImportUserBar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Importing Users from TAB file..."
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents lblTotal As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblSuccess As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblFailure As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents butPause As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
