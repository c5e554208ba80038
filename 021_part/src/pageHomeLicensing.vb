' Drives a licensing page that moves the user between panels for viewing, requesting, installing,
' exporting and importing a license, showing one group box at a time and returning to grpLicensing
' when each flow ends. Every handler builds a fresh Dmett from the same two constructor strings
' and reads or writes license state through it, so no Dmett instance is kept between clicks. State
' passes between steps through the detail panels: verify fills
' pnlInstallThisLicenseDetail.License, which the install button then passes on, and the import
' preview fills pnlImportLicenseDetail.License, which the OK button then imports. Export sets a
' "LicenseExported" value on the host, and both install and import delete it.
Imports Modioti
Imports ComponentFactory.Krypton.Toolkit
Imports System.Text.RegularExpressions

Public Class pageHomeLicensing

    ''' <summary>
    ''' Cache for the form that hosts this control. It is filled lazily by MainForm and used as the
    ''' owner for message boxes.
    ''' </summary>
    Private _mainForm As frmLicenseManager
    ''' <summary>
    ''' True once the request key has reached the clipboard. It is set only by
    ''' btnCopyRequestKey_Click and reset whenever the request form closes, so each new request
    ''' starts out as uncopied.
    ''' </summary>
    Private _requestKeyCopied As Boolean

    Private Sub btnCloseRequestForm_Click(sender As Object, e As EventArgs) Handles btnCloseRequestForm.Click
        ' The warning applies only once a key has been generated (grpRequestKey visible) and not
        ' copied. Closing while the detail fields are still shown needs no confirmation.
        If grpRequestKey.Visible AndAlso Not _requestKeyCopied Then
            If KryptonMessageBox.Show(MainForm, String.Format("The license request key hasn't been copied to the clipboard.{0}Close this form without saving the key?", vbNewLine), "Confirm Close", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
        End If
        grpLicensing.Show()
        grpNewLicenseRequest.Hide()
        _requestKeyCopied = False
    End Sub

    Private Sub pageHomeLicensing_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The Designer also raises Load, so the guard keeps the host lookup from running inside
        ' the designer.
        If Not Me.DesignMode Then
            Dim dm = New Modioti.Dmett("Ellerix", "MailboxMigrationManager")
            txtHostKey.Text = dm.GetHostKey

            Dim lResp = dm.GetCurrentLicense
            ' An empty LicenseID is how GetCurrentLicense reports that no license is installed.
            If lResp.LicenseID = Guid.Empty Then
                grpLicensing.ValuesSecondary.Heading = "No license exists on this host."
            Else
                ' Assumes an installed license always carries an "ExpireDate" date value.
                grpLicensing.ValuesSecondary.Heading = String.Format("License installed with an expiration date of: {0}", lResp.DateValue("ExpireDate").Value.ToLongDateString)
            End If
        End If
    End Sub

    Private Sub btnRequestCreateKey_Click(sender As Object, e As EventArgs) Handles btnRequestCreateKey.Click
        Dim dm = New Modioti.Dmett("Ellerix", "MailboxMigrationManager")
        ' The four contact fields go in as positional arguments. The address, machine name, the
        ' UserDomain environment variable and the host's current MaxCount, converted to text, go
        ' in as extra name/value pairs.
        Dim strReq = dm.CreateRequest(txtRequestCompanyName.Text, txtRequestContactName.Text, txtRequestContactEmail.Text, txtRequestContactPhone.Text,
                                      {("Address", txtRequestCompanyAddress.Text), ("ComputerName", My.Computer.Name), ("DomainName", Environ("UserDomain")), ("CurrentCount", CStr(dm.ULongValue("MaxCount", True)))})
        pnlRequestDetail.Hide()
        grpRequestKey.Show()

        Dim strbld As Text.StringBuilder = New Text.StringBuilder(strReq)
        ' Wraps the key at 40 characters per line. Each earlier vbNewLine adds 2 characters, hence
        ' the (x - 1) * 2 offset. Example: a 100-character key gives CalumnCount = 2, with breaks
        ' inserted at 40 and then at 82 (80 + 2), which yields lines of 40, 40 and 20 characters.
        ' A length that is an exact multiple of 40 gets a break after the last character.
        Dim CalumnCount = strReq.Length \ 40
        For x = 1 To CalumnCount
            strbld.Insert(x * 40 + (x - 1) * 2, vbNewLine)
        Next
        txtRequestKey.Text = strbld.ToString
    End Sub

    Public ReadOnly Property MainForm As Form
        Get
            ' FindForm returns Nothing until the control is parented. In that case nothing is
            ' cached and the lookup is repeated on the next call.
            If _mainForm Is Nothing Then
                _mainForm = Me.FindForm
            End If
            Return _mainForm
        End Get
    End Property

    Private Sub btnCopyRequestKey_Click(sender As Object, e As EventArgs) Handles btnCopyRequestKey.Click
        'Copy the text to the clipboard
        Try
            ' Clipboard access can throw if another process holds the clipboard, or if the text is
            ' empty. Either case lands in the Catch, and _requestKeyCopied stays False.
            Clipboard.Clear()
            Clipboard.SetText(txtRequestKey.Text)
            _requestKeyCopied = True
            KryptonMessageBox.Show(Me.MainForm, "Copied!", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            KryptonMessageBox.Show(Me.MainForm, "Failed to copy the key to the clipboard.  You can try again, or selected the text manually and use CTRL+C.", $"Clipboard Failed {ex.Message}", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub btnInstallLicense_Click(sender As Object, e As EventArgs) Handles btnInstallLicense.Click
        ' Resets the install group to its key-entry state: the details panel and install button
        ' stay hidden until btnVerifyLicenseKey succeeds.
        pnlInstallThisLicenseDetail.Hide()
        btnInstallThisLicense.Hide()
        pnlInstallLicenseKey.Show()
        txtLicenseKeyToInstall.Clear()
        grpInstallLicense.Show()
        grpLicensing.Hide()
    End Sub

    Private Sub btnGenerateLicenseRequest_Click(sender As Object, e As EventArgs) Handles btnCreateLicenseRequest.Click
        grpLicensing.Hide()
        Dim lic = New Modioti.Dmett("Ellerix", "MailboxMigrationManager").GetCurrentLicense
        txtRequestCompanyAddress.Clear()
        txtRequestCompanyName.Clear()
        txtRequestContactEmail.Clear()
        txtRequestContactName.Clear()
        txtRequestContactPhone.Clear()
        ' Disabled after the Clear calls, because those raise TextChanged on empty fields. The
        ' prefill below can then re-enable the button through txtRequestCompanyAddress_TextChanged
        ' when all five fields end up non-empty.
        btnRequestCreateKey.Enabled = False

        ' When a license already exists, its contact details prefill the request so the user only
        ' edits them.
        If lic.LicenseID <> Guid.Empty Then
            txtRequestCompanyAddress.Text = lic.StringValue("Address").Value
            txtRequestCompanyName.Text = lic.CompanyName
            txtRequestContactEmail.Text = lic.ContactEmail
            txtRequestContactPhone.Text = lic.ContactPhone
            txtRequestContactName.Text = lic.ContactName
        End If
        pnlRequestDetail.Show()
        grpRequestKey.Hide()
        grpNewLicenseRequest.Show()

    End Sub

    Private Sub btnVerifyLicenseKey_Click(sender As Object, e As EventArgs) Handles btnVerifyLicenseKey.Click
        If txtLicenseKeyToInstall.TextLength = 0 Then
            Exit Sub
        End If

        Try
            Dim dm = New Modioti.Dmett("Ellerix", "MailboxMigrationManager")
            ' Pulls the key out of pasted text that may include surrounding header or footer
            ' lines. The match starts at the literal "rAAA" prefix, covers base64-style
            ' characters, whitespace and hyphens, and must end just before a
            ' whitespace-then-dashes line or at the end of the text. Line breaks, tabs and spaces
            ' are then removed so the key is one unbroken string.
            Dim strLic = Regex.Match(txtLicenseKeyToInstall.Text, "rAAA[0-9a-zA-Z/+=\s\r\n-]+(?=[\s\r\n]+--+|\s*$)").Value.Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "").Replace(" ", "")
            Dim licResp = dm.CrackLicense(strLic)

            ' Fields are filled in place, but the panel is only shown after every check passes. An
            ' early exit leaves the key-entry panel in view.
            With pnlInstallThisLicenseDetail
                .Company = licResp.CompanyName
                If licResp.StringValue.ContainsKey("Address") Then
                    .Address = licResp.StringValue("Address").Value
                Else
                    .Address = ""
                End If
                .ContactName = licResp.ContactName
                .ContactPhone = licResp.ContactPhone
                .ContactEmail = licResp.ContactEmail
                .ExpireDate = licResp.DateValue("ExpireDate").Value
                ' Compares against Modioti.Utils.GetValidatedCurrentDate rather than the local
                ' clock. An expired key exits here, and btnInstallThisLicense stays hidden.
                If Modioti.Utils.GetValidatedCurrentDate > .ExpireDate Then
                    'Expired!
                    KryptonMessageBox.Show(Me.MainForm, $"The license key provided expired on {.ExpireDate.ToLongDateString} and cannot be installed.", "Expired License", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                .PurchaseDate = licResp.DateValue("PurchaseDate").Value

                Dim ExchOrgs = New Dictionary(Of Guid, String)
                If licResp.StringValue.ContainsKey("ExchangeOrgs") Then
                    'Note:  This has become RegEx only because it has to check !newline chars to avoid DNs, but only trying to split on commas following guids
                    Dim orgIDs() As String = Regex.Split(licResp.StringValue("ExchangeOrgs").Value, "(?<=[0-9a-f-]{36}\s*),", RegexOptions.IgnoreCase)
                    For Each nextItem In orgIDs
                        If Not String.IsNullOrEmpty(nextItem) Then
                            ' Each item is expected as "name:guid": the text before the first
                            ' colon becomes the value and the text after it is parsed as the Guid
                            ' key. A repeated Guid overwrites the earlier name.
                            ExchOrgs(New Guid(nextItem.Split(":"c)(1))) = nextItem.Split(":"c)(0)
                        End If
                    Next
                End If

                .LicenseID = licResp.LicenseID.ToString
                ' Keeps the cleaned key text, not the raw pasted text, for
                ' btnInstallThisLicense_Click to pass to SetLicense.
                .License = strLic
                If licResp.StringValue.ContainsKey("LicenseType") Then
                    .LicenseType = licResp.StringValue("LicenseType").Value
                End If
                If licResp.ULongValue.ContainsKey("MaxCount") Then
                    Dim u = licResp.ULongValue("MaxCount")
                    .LicenseQuantity = licResp.ULongValue("MaxCount").Value
                    ' Carries the operation stored with MaxCount in the key, so the details panel
                    ' shows how the quantity will be applied.
                    .LicenseQuantityOperation = u.Operation
                End If
                ' A license with no type and a quantity of 0 is shown as "Evaluation".
                If String.IsNullOrEmpty(.LicenseType) AndAlso .LicenseQuantity = 0 Then .LicenseType = "Evaluation"
            End With
            pnlInstallLicenseKey.Hide()
            pnlInstallThisLicenseDetail.Show()
            btnInstallThisLicense.Show()
        Catch ex As Exception
            'error message
            KryptonMessageBox.Show(Me.MainForm, $"Error validating license key.{vbNewLine}{ex.Message}", "License Key Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            'do nothing, allow them to try again.
        End Try
    End Sub

    Private Sub btnCancelLicenseInstall_Click(sender As Object, e As EventArgs) Handles btnCancelLicenseInstall.Click
        grpInstallLicense.Hide()
        grpLicensing.Show()
    End Sub

    Private Sub btnCloseLicenseViewer_Click(sender As Object, e As EventArgs) Handles btnCloseLicenseViewer.Click
        grpInstalledLicenses.Hide()
        grpLicensing.Show()
    End Sub

    Private Sub btnViewLicenses_Click(sender As Object, e As EventArgs) Handles btnViewLicenses.Click
        Dim dmettHost = New Modioti.Dmett("Ellerix", "MailboxMigrationManager")
        Dim lR = dmettHost.GetCurrentLicense
        If lR.LicenseID = Guid.Empty Then
            KryptonMessageBox.Show(Me.MainForm, $"No licenses exist on this host for the Mailbox Migration Manager.", "No License", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            grpLicensing.Hide()

            With pnlInstalledLicenseDetail
                .LicenseID = lR.LicenseID.ToString
                .Company = lR.CompanyName
                .Address = lR.StringValue("Address").Value
                .ContactName = lR.ContactName
                .ContactPhone = lR.ContactPhone
                .ContactEmail = lR.ContactEmail
                .PurchaseDate = lR.DateValue("PurchaseDate").Value
                .ExpireDate = lR.DateValue("ExpireDate").Value
                If lR.StringValue.ContainsKey("LicenseType") Then
                    .LicenseType = lR.StringValue("LicenseType").Value
                End If
                ' The quantity shown is the host's current MaxCount from dmettHost, not a value
                ' read from the license record, so it reflects earlier exports.
                .LicenseQuantity = dmettHost.ULongValue("MaxCount", True)
                If String.IsNullOrEmpty(.LicenseType) AndAlso .LicenseQuantity = 0 Then .LicenseType = "Evaluation"
            End With

            grpInstalledLicenses.Show()
        End If

    End Sub

    Private Sub btnExportLicense_Click(sender As Object, e As EventArgs) Handles btnExportLicense.Click
        Dim dmettHost = New Modioti.Dmett("Ellerix", "MailboxMigrationManager")
        If dmettHost.GetCurrentLicense.LicenseID = Guid.Empty Then
            KryptonMessageBox.Show(Me.MainForm, $"No license exists for export on this host.", "No License", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Export needs a positive available count, because it sets the slider and spinner range.
        If dmettHost.ULongValue("MaxCount", True) <= 0 Then
            KryptonMessageBox.Show(Me.MainForm, $"There are no quantity of licenses available on this host to export.", "No License", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Both controls get the same maximum, and the Value = 0 reset goes through the
        ' ValueChanged handlers, so the track bar also moves to 0.
        txtQuantityToExport.Maximum = dmettHost.ULongValue("MaxCount", True)
        txtQuantityToExport.Value = 0
        trackQuantityToExport.Maximum = dmettHost.ULongValue("MaxCount", True)

        ' Small ranges get ticks every 10. Larger ranges get about 20 ticks, rounded up to a
        ' multiple of 10. Example: a maximum of 500 gives 500 \ 10 = 50, which is not below 10, so
        ' 500 \ 20 = 25, rounded up to 30. A maximum of 50 gives 5, so 10 is used.
        trackQuantityToExport.TickFrequency = trackQuantityToExport.Maximum \ 10
        If trackQuantityToExport.TickFrequency < 10 Then
            trackQuantityToExport.TickFrequency = 10
        Else
            trackQuantityToExport.TickFrequency = trackQuantityToExport.Maximum \ 20
            trackQuantityToExport.TickFrequency = ((trackQuantityToExport.TickFrequency + 10 - 1) \ 10) * 10
        End If

        lblQuantityMax.Text = dmettHost.ULongValue("MaxCount", True)

        grpLicensing.Hide()
        txtExportToHostKey.Clear()
        grpExportLicense.Show()
    End Sub

    Private Sub txtExportToHostKey_TextChanged(sender As Object, e As EventArgs) Handles txtExportToHostKey.TextChanged
        ' The export button is enabled only while a target host key has been entered.
        btnExportLicenseNow.Enabled = txtExportToHostKey.TextLength <> 0
    End Sub

    Private Sub btnExportLicenseNow_Click(sender As Object, e As EventArgs) Handles btnExportLicenseNow.Click
        Dim dmettMainHost As Dmett
        Try
            dmettMainHost = New Dmett("Ellerix", "MailboxMigrationManager")
        Catch ex As Exception
            KryptonMessageBox.Show(Me.MainForm, $"An error occurred when trying to export the license:{vbNewLine}{ex.ToString}", "Export Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            'do nothing, just go back to main export screen
            Exit Sub
        End Try


        ' A zero quantity is rejected before the host key is validated or any confirmation is
        ' shown.
        If trackQuantityToExport.Value = 0 Then
            KryptonMessageBox.Show(Me, $"The export quantity is set to zero.  Choose a value greater than zero and try again.", "Invalid Quantity", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Try
            ' ValidateHostKey returns a pair: Item1 says whether the key is valid and Item2
            ' carries the reason shown when it is not. A parse exception is reported the same way
            ' through the Catch.
            Dim hKey = dmettMainHost.ValidateHostKey(txtExportToHostKey.Text)
            If hKey.Item1 = False Then
                KryptonMessageBox.Show(Me, $"The hostkey provided is not valid. {vbCrLf}{hKey.Item2}{vbCrLf}Make sure that all characters of the source's HostKey have been captured.", "Invalid HostKey", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Catch ex As Exception
            KryptonMessageBox.Show(Me, $"The hostkey provided is not valid and caused an error when parsing it ({ex.Message}). {vbCrLf}Make sure that all characters of the source's HostKey have been captured.", "Invalid HostKey", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        ' Choosing the full maximum selects the whole-license export path. Any smaller value takes
        ' the quantity path at ExportLicenseQuantity below.
        If trackQuantityToExport.Value = trackQuantityToExport.Maximum Then
            'use the old/simpler tokenized undecrypted export method
            If KryptonMessageBox.Show(Me, $"This will export the entire license count and render the application on this host unusable. {vbNewLine}{vbNewLine}Continue?", "Confirm license export", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
        Else
            If KryptonMessageBox.Show(Me, $"This will export {trackQuantityToExport.Value} from the current license count and reduce the quantity on this host. {vbNewLine}{vbNewLine}Continue?", "Confirm license export", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
        End If


        Dim fileDialog = New SaveFileDialog With {
            .Title = "Select save location for exported license...",
            .AddExtension = True,
            .AutoUpgradeEnabled = True,
            .CheckFileExists = False,
            .CheckPathExists = True,
            .DefaultExt = ".export.pslic",
            .DereferenceLinks = True,
            .Filter = "Ellerix License Export Files (*.export.pslic)|*.export.pslic|" &
                "All files (*.*)|*.*",
            .FilterIndex = 0
                       }

        ' Cancelling the save dialog exits without exporting or setting the exported flag.
        If fileDialog.ShowDialog(Me) = DialogResult.OK Then
            'User picked a file and this source is valid!
            Try
                If trackQuantityToExport.Value = trackQuantityToExport.Maximum Then
                    Dim licExport As String = dmettMainHost.ExportLicense(txtExportToHostKey.Text)
                    ' Marks the host as having exported. btnInstallThisLicense_Click and
                    ' btnImportOk_Click delete this value after a successful install or import.
                    dmettMainHost.LongValue("LicenseExported", False, False) = 1
                    IO.File.WriteAllText(fileDialog.FileName, licExport)
                    KryptonMessageBox.Show(Me.MainForm, $"License export completed.{vbNewLine}Remember that the exported license can only be imported onto the host from which the hostkey was created.", "Exported", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    grpExportLicense.Hide()
                    grpLicensing.Show()
                Else
                    ' Exports only the chosen count, passed as a ("MaxCount", value) pair and tied
                    ' to the target host key.
                    Dim licExport As String = dmettMainHost.ExportLicenseQuantity(txtExportToHostKey.Text, {("MaxCount", trackQuantityToExport.Value)})
                    dmettMainHost.LongValue("LicenseExported", False, False) = 1
                    IO.File.WriteAllText(fileDialog.FileName, licExport)
                    KryptonMessageBox.Show(Me.MainForm, $"License export completed.{vbNewLine}Remember that the exported license can only be imported onto the host from which the hostkey was created.", "Exported", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    grpExportLicense.Hide()
                    grpLicensing.Show()
                End If
            Catch ex As Exception
                KryptonMessageBox.Show(Me.MainForm, $"An error occurred when trying to export the license:{vbNewLine}{ex.ToString}", "Export Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                'do nothing, just go back to main export screen
                Exit Sub
            End Try
        End If
        fileDialog.Dispose()
        fileDialog = Nothing


    End Sub

    Private Sub btnImportLicense_Click(sender As Object, e As EventArgs) Handles btnImportLicense.Click
        Dim fileDialog = New OpenFileDialog With {
            .Title = "Select an exported license file...",
            .AddExtension = True,
            .AutoUpgradeEnabled = True,
            .CheckFileExists = True,
            .CheckPathExists = True,
            .DefaultExt = ".export.pslic",
            .DereferenceLinks = True,
            .Filter = "Ellerix Exported License Files (*.export.pslic)|*.export.pslic|" &
                "All files (*.*)|*.*",
            .FilterIndex = 0,
            .Multiselect = False
                       }

        If fileDialog.ShowDialog(Me) = DialogResult.OK Then
            'User picked a file and this source is valid!
            Dim dmettMainHost = New Dmett("Ellerix", "MailboxMigrationManager")
            ' The whole file text is kept, and it is passed unchanged to ImportLicense when the
            ' preview is confirmed.
            Dim licFileContents As String = IO.File.ReadAllText(fileDialog.FileName)
            Try
                ' CrackExport only reads the export for the preview, and nothing is installed yet.
                ' Its failures, like those in the field reads below, show the import warning and
                ' leave the main page unchanged.
                Dim licExport = dmettMainHost.CrackExport(licFileContents)

                With pnlImportLicenseDetail
                    .LicenseID = licExport.LicenseID.ToString
                    .Company = licExport.CompanyName
                    .Address = licExport.StringValue("Address").Value
                    .ContactName = licExport.ContactName
                    .ContactPhone = licExport.ContactPhone
                    .ContactEmail = licExport.ContactEmail
                    .PurchaseDate = licExport.DateValue("PurchaseDate").Value
                    .ExpireDate = licExport.DateValue("ExpireDate").Value
                    .License = licFileContents
                    If licExport.StringValue.ContainsKey("LicenseType") Then
                        .LicenseType = licExport.StringValue("LicenseType").Value
                    End If
                    If licExport.ULongValue.ContainsKey("MaxCount") Then
                        .LicenseQuantity = licExport.ULongValue("MaxCount").Value
                        ' Imported quantities are always shown as added to the host's count,
                        ' whatever operation the export stored.
                        .LicenseQuantityOperation = Modioti.ValueOperation.Add
                    End If

                    ' The same "Evaluation" rule as the install and view paths.
                    If String.IsNullOrEmpty(.LicenseType) AndAlso .LicenseQuantity = 0 Then .LicenseType = "Evaluation"
                End With
                grpImportLicensePreview.Show()
                grpLicensing.Hide()
            Catch ex As Exception
                KryptonMessageBox.Show(Me.MainForm, $"The exported license details could not be imported.  Note that an export can only be imported once, and only on the host matching the HostKey from which it was created.{vbNewLine}{vbNewLine}{ex.Message}", "Import Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        End If


        fileDialog.Dispose()
        fileDialog = Nothing
    End Sub

    Private Sub btnImportCancel_Click(sender As Object, e As EventArgs) Handles btnImportCancel.Click
        grpLicensing.Show()
        grpImportLicensePreview.Hide()
    End Sub

    Private Sub btnImportOk_Click(sender As Object, e As EventArgs) Handles btnImportOk.Click
        'IMPORT IT!
        Dim dmettThisSystem = New Dmett("Ellerix", "MailboxMigrationManager")
        Try
            ' Imports from the file text kept during the preview. Any exception stops before the
            ' exported flag is cleared or the success message is shown.
            dmettThisSystem.ImportLicense(pnlImportLicenseDetail.License)
            dmettThisSystem.DeleteValue("LicenseExported")
        Catch ex As Exception
            KryptonMessageBox.Show(Me.MainForm, $"The exported license details could not be imported.  Note that an export can only be imported once, and only on the host matching the HostKey from which it was created.{vbNewLine}{vbNewLine}{ex.Message}", "Import Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try
        KryptonMessageBox.Show(Me.MainForm, $"License has now been installed.  Close and re-open the application to enable its use.", "Imported License Applied", MessageBoxButtons.OK, MessageBoxIcon.Information)
        grpImportLicensePreview.Hide()
        grpLicensing.Show()

    End Sub

    Private Sub btnHostKeyCopy_Click(sender As Object, e As EventArgs) Handles btnHostKeyCopy.Click
        ' Copies the host key shown since Load, for use when another host exports a license to
        ' this one.
        Clipboard.SetText(txtHostKey.Text)
        KryptonMessageBox.Show(Me.MainForm, "Copied!", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub btnExportCancel_Click(sender As Object, e As EventArgs) Handles btnExportCancel.Click
        grpExportLicense.Hide()
        grpLicensing.Show()
    End Sub

    Private Sub btnInstallThisLicense_Click(sender As Object, e As EventArgs) Handles btnInstallThisLicense.Click
        Dim dmetLic = New Dmett("Ellerix", "MailboxMigrationManager")
        Try
            ' Installs the cleaned key kept by btnVerifyLicenseKey_Click. The exported flag is
            ' cleared only when SetLicense succeeds.
            dmetLic.SetLicense(pnlInstallThisLicenseDetail.License)
            dmetLic.DeleteValue("LicenseExported")
        Catch ex As Exception
            KryptonMessageBox.Show(Me.MainForm, $"An error occurred during license installation:{vbNewLine}{ex.Message}", "License Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            'don't close, allow them to try again
            Exit Sub
        End Try
        KryptonMessageBox.Show(Me.MainForm, $"License has now been installed.  Close and re-open the application (if any instances are running) to enable its use.", "New License Applied", MessageBoxButtons.OK, MessageBoxIcon.Information)
        grpInstallLicense.Hide()
        grpLicensing.Show()
    End Sub

    Private Sub txtLicenseKeyToInstall_TextChanged(sender As Object, e As EventArgs) Handles txtLicenseKeyToInstall.TextChanged
        ' Verification stays disabled until some key text has been pasted.
        btnVerifyLicenseKey.Enabled = txtLicenseKeyToInstall.TextLength <> 0
    End Sub

    Private Sub txtRequestKey_GotFocus(sender As Object, e As EventArgs) Handles txtRequestKey.GotFocus
        ' Selects the whole wrapped key on focus so it can be copied by hand.
        txtRequestKey.SelectAll()
    End Sub

    Private Sub txtRequestCompanyAddress_TextChanged(sender As Object, e As EventArgs) Handles txtRequestCompanyAddress.TextChanged, txtRequestContactPhone.TextChanged, txtRequestContactName.TextChanged, txtRequestCompanyName.TextChanged, txtRequestContactEmail.TextChanged
        ' The button is only ever enabled here, once all five fields are non-empty. Emptying a
        ' field later does not disable it, and the button is reset only when the request form is
        ' reopened.
        If Not String.IsNullOrEmpty(txtRequestCompanyAddress.Text) AndAlso
            Not String.IsNullOrEmpty(txtRequestCompanyName.Text) AndAlso
            Not String.IsNullOrEmpty(txtRequestContactEmail.Text) AndAlso
            Not String.IsNullOrEmpty(txtRequestContactName.Text) AndAlso
            Not String.IsNullOrEmpty(txtRequestContactPhone.Text) Then
            btnRequestCreateKey.Enabled = True
        End If
    End Sub

    Private Sub trackQuantityToExport_ValueChanged(sender As Object, e As EventArgs) Handles trackQuantityToExport.ValueChanged
        ' This handler and the one below keep the track bar and the numeric box in step. Each
        ' assignment raises the other control's ValueChanged only when the value actually changes,
        ' so the two do not loop.
        txtQuantityToExport.Value = trackQuantityToExport.Value
    End Sub

    Private Sub txtQuantityToExport_ValueChanged(sender As Object, e As EventArgs) Handles txtQuantityToExport.ValueChanged
        ' The numeric box holds a Decimal, which is converted to the track bar's Integer. Both
        ' share the same Maximum from btnExportLicense_Click.
        trackQuantityToExport.Value = txtQuantityToExport.Value
    End Sub
End Class
