<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrigScript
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrigScript))
        Me.lblDesc = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.txtScriptEventType = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.lblScriptEvent = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtScriptEngine = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtScriptFile = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtScriptParameters = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkWaitForScriptToComplete = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.btnOK = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnCopy = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.chkEnabledForRun = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.SuspendLayout()
        '
        'lblDesc
        '
        Me.lblDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDesc.AutoSize = False
        Me.lblDesc.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblDesc.Location = New System.Drawing.Point(8, 9)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(653, 249)
        Me.lblDesc.StateCommon.Font = New System.Drawing.Font("Segoe UI Semilight", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.Text = resources.GetString("lblDesc.Text")
        '
        'txtScriptEventType
        '
        Me.txtScriptEventType.Location = New System.Drawing.Point(174, 268)
        Me.txtScriptEventType.Name = "txtScriptEventType"
        Me.txtScriptEventType.ReadOnly = True
        Me.txtScriptEventType.Size = New System.Drawing.Size(225, 17)
        Me.txtScriptEventType.StateCommon.Content.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScriptEventType.TabIndex = 1
        '
        'lblScriptEvent
        '
        Me.lblScriptEvent.Location = New System.Drawing.Point(92, 268)
        Me.lblScriptEvent.Name = "lblScriptEvent"
        Me.lblScriptEvent.Size = New System.Drawing.Size(74, 16)
        Me.lblScriptEvent.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScriptEvent.TabIndex = 2
        Me.lblScriptEvent.Values.Text = "Script Event:"
        '
        'txtScriptEngine
        '
        Me.txtScriptEngine.Location = New System.Drawing.Point(174, 294)
        Me.txtScriptEngine.Name = "txtScriptEngine"
        Me.txtScriptEngine.ReadOnly = True
        Me.txtScriptEngine.Size = New System.Drawing.Size(420, 17)
        Me.txtScriptEngine.StateCommon.Content.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScriptEngine.TabIndex = 1
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Location = New System.Drawing.Point(56, 294)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(110, 16)
        Me.KryptonLabel1.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel1.TabIndex = 2
        Me.KryptonLabel1.Values.Text = "Script Engine (exe):"
        '
        'txtScriptFile
        '
        Me.txtScriptFile.Location = New System.Drawing.Point(174, 320)
        Me.txtScriptFile.Name = "txtScriptFile"
        Me.txtScriptFile.ReadOnly = True
        Me.txtScriptFile.Size = New System.Drawing.Size(420, 17)
        Me.txtScriptFile.StateCommon.Content.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScriptFile.TabIndex = 1
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.Location = New System.Drawing.Point(102, 320)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(64, 16)
        Me.KryptonLabel2.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel2.TabIndex = 2
        Me.KryptonLabel2.Values.Text = "Script File:"
        '
        'txtScriptParameters
        '
        Me.txtScriptParameters.Location = New System.Drawing.Point(174, 346)
        Me.txtScriptParameters.Name = "txtScriptParameters"
        Me.txtScriptParameters.ReadOnly = True
        Me.txtScriptParameters.Size = New System.Drawing.Size(420, 17)
        Me.txtScriptParameters.StateCommon.Content.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtScriptParameters.TabIndex = 1
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.Location = New System.Drawing.Point(62, 346)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(104, 16)
        Me.KryptonLabel3.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel3.TabIndex = 2
        Me.KryptonLabel3.Values.Text = "Script Parameters:"
        '
        'chkWaitForScriptToComplete
        '
        Me.chkWaitForScriptToComplete.Enabled = False
        Me.chkWaitForScriptToComplete.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkWaitForScriptToComplete.Location = New System.Drawing.Point(174, 372)
        Me.chkWaitForScriptToComplete.Name = "chkWaitForScriptToComplete"
        Me.chkWaitForScriptToComplete.Size = New System.Drawing.Size(230, 16)
        Me.chkWaitForScriptToComplete.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWaitForScriptToComplete.TabIndex = 3
        Me.chkWaitForScriptToComplete.Text = "Script would originally wait for completion"
        Me.chkWaitForScriptToComplete.Values.Text = "Script would originally wait for completion"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(566, 414)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 25)
        Me.btnOK.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.TabIndex = 4
        Me.btnOK.Values.Text = "&OK"
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Location = New System.Drawing.Point(12, 414)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(127, 25)
        Me.btnCopy.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCopy.TabIndex = 4
        Me.btnCopy.Values.Text = "&Copy to clipboard"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Location = New System.Drawing.Point(145, 419)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(242, 19)
        Me.KryptonLabel4.StateCommon.ShortText.Font = New System.Drawing.Font("Segoe UI Semilight", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel4.TabIndex = 2
        Me.KryptonLabel4.Values.Text = "this will copy all elements above as 6 lines of text"
        '
        'chkEnabledForRun
        '
        Me.chkEnabledForRun.Enabled = False
        Me.chkEnabledForRun.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalControl
        Me.chkEnabledForRun.Location = New System.Drawing.Point(405, 268)
        Me.chkEnabledForRun.Name = "chkEnabledForRun"
        Me.chkEnabledForRun.Size = New System.Drawing.Size(132, 16)
        Me.chkEnabledForRun.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnabledForRun.TabIndex = 3
        Me.chkEnabledForRun.Text = "Script Enabled for run"
        Me.chkEnabledForRun.Values.Text = "Script Enabled for run"
        '
        'frmOrigScript
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(668, 451)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkEnabledForRun)
        Me.Controls.Add(Me.chkWaitForScriptToComplete)
        Me.Controls.Add(Me.KryptonLabel4)
        Me.Controls.Add(Me.KryptonLabel3)
        Me.Controls.Add(Me.KryptonLabel2)
        Me.Controls.Add(Me.KryptonLabel1)
        Me.Controls.Add(Me.lblScriptEvent)
        Me.Controls.Add(Me.txtScriptParameters)
        Me.Controls.Add(Me.txtScriptFile)
        Me.Controls.Add(Me.txtScriptEngine)
        Me.Controls.Add(Me.txtScriptEventType)
        Me.Controls.Add(Me.lblDesc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmOrigScript"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Old scripting feature found."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblDesc As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    Private WithEvents txtScriptEventType As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents lblScriptEvent As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtScriptEngine As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtScriptFile As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtScriptParameters As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents chkWaitForScriptToComplete As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents btnOK As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnCopy As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents chkEnabledForRun As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
End Class
