<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormProgressBar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormProgressBar))
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.lblTotal = New Infragistics.Win.Misc.UltraLabel
        Me.lblSuccess = New Infragistics.Win.Misc.UltraLabel
        Me.lblFailure = New Infragistics.Win.Misc.UltraLabel
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.lblO365UserPasswordLog = New System.Windows.Forms.LinkLabel
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel
        Me.butViewLog = New Infragistics.Win.Misc.UltraButton
        Me.ProgressBar1 = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.butCancel = New Infragistics.Win.Misc.UltraButton
        Me.butOk = New Infragistics.Win.Misc.UltraButton
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.bwCreateUsers = New System.ComponentModel.BackgroundWorker
        Me.bwPurgeUsers = New System.ComponentModel.BackgroundWorker
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTotal
        '
        Appearance1.BackColor = System.Drawing.Color.Transparent
        Appearance1.ForeColor = System.Drawing.Color.Black
        Appearance1.Image = CType(resources.GetObject("Appearance1.Image"), Object)
        Appearance1.TextVAlignAsString = "Middle"
        Me.lblTotal.Appearance = Appearance1
        Me.lblTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotal.Location = New System.Drawing.Point(15, 50)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(396, 23)
        Me.lblTotal.TabIndex = 113
        Me.lblTotal.Text = "Total Recipients :"
        '
        'lblSuccess
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Appearance2.ForeColor = System.Drawing.Color.Black
        Appearance2.Image = CType(resources.GetObject("Appearance2.Image"), Object)
        Appearance2.TextVAlignAsString = "Middle"
        Me.lblSuccess.Appearance = Appearance2
        Me.lblSuccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSuccess.Location = New System.Drawing.Point(15, 84)
        Me.lblSuccess.Name = "lblSuccess"
        Me.lblSuccess.Size = New System.Drawing.Size(446, 23)
        Me.lblSuccess.TabIndex = 112
        Me.lblSuccess.Text = "Total Recipients that matched successfully : 0"
        '
        'lblFailure
        '
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Appearance3.ForeColor = System.Drawing.Color.Black
        Appearance3.Image = CType(resources.GetObject("Appearance3.Image"), Object)
        Appearance3.TextVAlignAsString = "Middle"
        Me.lblFailure.Appearance = Appearance3
        Me.lblFailure.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFailure.Location = New System.Drawing.Point(15, 117)
        Me.lblFailure.Name = "lblFailure"
        Me.lblFailure.Size = New System.Drawing.Size(464, 23)
        Me.lblFailure.TabIndex = 111
        Me.lblFailure.Text = "Total users that could not be automatically matched: 0"
        '
        'UltraGroupBox1
        '
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Appearance4.BackColor2 = System.Drawing.Color.WhiteSmoke
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance4.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.UltraGroupBox1.Appearance = Appearance4
        Me.UltraGroupBox1.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.None
        Me.UltraGroupBox1.Controls.Add(Me.lblO365UserPasswordLog)
        Me.UltraGroupBox1.Controls.Add(Me.UltraLabel2)
        Me.UltraGroupBox1.Controls.Add(Me.butViewLog)
        Me.UltraGroupBox1.Controls.Add(Me.ProgressBar1)
        Me.UltraGroupBox1.Controls.Add(Me.butCancel)
        Me.UltraGroupBox1.Controls.Add(Me.butOk)
        Me.UltraGroupBox1.Controls.Add(Me.lblTotal)
        Me.UltraGroupBox1.Controls.Add(Me.lblSuccess)
        Me.UltraGroupBox1.Controls.Add(Me.lblFailure)
        Me.UltraGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(494, 238)
        Me.UltraGroupBox1.TabIndex = 111
        '
        'lblO365UserPasswordLog
        '
        Me.lblO365UserPasswordLog.AutoSize = True
        Me.lblO365UserPasswordLog.Location = New System.Drawing.Point(287, 179)
        Me.lblO365UserPasswordLog.Name = "lblO365UserPasswordLog"
        Me.lblO365UserPasswordLog.Size = New System.Drawing.Size(192, 13)
        Me.lblO365UserPasswordLog.TabIndex = 122
        Me.lblO365UserPasswordLog.TabStop = True
        Me.lblO365UserPasswordLog.Text = "View Office 365 new user password file"
        Me.lblO365UserPasswordLog.Visible = False
        '
        'UltraLabel2
        '
        Appearance5.BackColor = System.Drawing.Color.Transparent
        Appearance5.FontData.BoldAsString = "True"
        Appearance5.FontData.Name = "Microsoft Sans Serif"
        Appearance5.FontData.SizeInPoints = 12.0!
        Appearance5.ForeColor = System.Drawing.Color.Black
        Appearance5.TextVAlignAsString = "Middle"
        Me.UltraLabel2.Appearance = Appearance5
        Me.UltraLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel2.Location = New System.Drawing.Point(15, 1)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(464, 30)
        Me.UltraLabel2.TabIndex = 121
        Me.UltraLabel2.Text = "Please wait..."
        '
        'butViewLog
        '
        Appearance6.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.butViewLog.Appearance = Appearance6
        Me.butViewLog.Location = New System.Drawing.Point(228, 207)
        Me.butViewLog.Name = "butViewLog"
        Me.butViewLog.Size = New System.Drawing.Size(75, 23)
        Me.butViewLog.TabIndex = 118
        Me.butViewLog.Text = "View log"
        Me.butViewLog.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butViewLog.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 151)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(464, 25)
        Me.ProgressBar1.TabIndex = 117
        Me.ProgressBar1.Text = "[Formatted]"
        Me.ProgressBar1.UseFlatMode = Infragistics.Win.DefaultableBoolean.[True]
        Me.ProgressBar1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
        '
        'butCancel
        '
        Appearance7.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.butCancel.Appearance = Appearance7
        Me.butCancel.Location = New System.Drawing.Point(309, 207)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(84, 23)
        Me.butCancel.TabIndex = 116
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        Me.butCancel.Visible = False
        '
        'butOk
        '
        Appearance8.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.butOk.Appearance = Appearance8
        Me.butOk.Location = New System.Drawing.Point(399, 207)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(84, 23)
        Me.butOk.TabIndex = 114
        Me.butOk.Text = "Close"
        Me.butOk.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'bwCreateUsers
        '
        Me.bwCreateUsers.WorkerReportsProgress = True
        Me.bwCreateUsers.WorkerSupportsCancellation = True
        '
        'bwPurgeUsers
        '
        Me.bwPurgeUsers.WorkerReportsProgress = True
        Me.bwPurgeUsers.WorkerSupportsCancellation = True
        '
        'FormProgressBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(494, 238)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormProgressBar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTotal As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblSuccess As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblFailure As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents butOk As Infragistics.Win.Misc.UltraButton
    Friend WithEvents butCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ProgressBar1 As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwCreateUsers As System.ComponentModel.BackgroundWorker
    Friend WithEvents butViewLog As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents bwPurgeUsers As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblO365UserPasswordLog As System.Windows.Forms.LinkLabel
End Class
