' Fills the profile-configuration form from the text of a config file, and wires the form's browse
' buttons and enable/disable handlers. LoadConfig passes the whole text to a series of Do
' routines. Most of them first reset their controls to a default. Each then checks a named-pattern
' regex field and copies the matched "val" group (or the "wait", "script" and "params" groups)
' into checkboxes, option buttons, combo indexes, sliders or text boxes. The config-file browse
' handler reads the chosen file, ends the program for files containing IsSameForest=yes, and
' otherwise calls LoadConfig. Changing Checked or SelectedIndex during loading raises the change
' handlers at the end of the file, so loading also sets which dependent controls are enabled.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Imports ComponentFactory.Krypton.Toolkit

Partial Public Class frmProfConfig
    Inherits KryptonForm
#Region "File IO Funcs"
    ''' <summary>
    ''' The box is cleared first, so a file without the key leaves it empty instead of keeping the
    ''' previous file's value.
    ''' </summary>
    Private Sub DoPUFFile(configText As String)
        txtPUFFile.Text = ""
        If rxPUF.IsMatch(configText) Then
            txtPUFFile.Text = rxPUF.Match(configText).Groups("val").Value
        End If
    End Sub
    ''' <summary>
    ''' Both patterns are unanchored and case-insensitive, so they test for a substring, and the
    ''' true test runs first. "Yes" and "10" give True, "False" and "0" give False, and a value
    ''' containing both sets, such as "yes/no", gives True. A value matching neither set gives
    ''' Nothing, or False when TreatNullAsFalse is set. Callers unwrap the Boolean? with
    ''' GetValueOrDefault.
    ''' </summary>
    Private Shared Function ValueAsBoolean(_value As String, Optional TreatNullAsFalse As Boolean = False) As Boolean?
        If Regex.IsMatch(_value, "y|yes|ok|true|1|-1", RegexOptions.IgnoreCase) Then
            Return True
        ElseIf Regex.IsMatch(_value, "n|no|false|0", RegexOptions.IgnoreCase) Then
            Return False
        ElseIf TreatNullAsFalse Then
            Return False
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Every control is reset, then the keys are tried in a fixed order: skip-update, force-close,
    ''' prompt-close, prompt-delay. The first key that reads as true sets the state and returns. The
    ''' reopen setting is applied last, in Finally.
    ''' </summary>
    Private Sub DoOutlookRunning(configText As String)
        chkOutlookRunning.Checked = False
        optOutlookRunningCloseWithoutPrompt.Checked = False
        optOutlookRunningPromptAndWait.Checked = False
        optOutlookRunningPromptAndClose.Checked = False
        chkOutlookRunningReopenAfterForceClose.Checked = False
        ' This path exits before the Try block, so its Finally does not run, and Reopen is left
        ' unchecked.
        If rxOutlookRunningSkipUpdate.IsMatch(configText) Then
            ' skip update if Outlook is running - disable the page in the tab
            If ValueAsBoolean(rxOutlookRunningSkipUpdate.Match(configText).Groups("val").Value, True).GetValueOrDefault() Then
                chkOutlookRunningPage.Checked = False
                Exit Sub
            End If

        End If
        Try
            ' prompt, do not wait, close outlook without asking
            If rxOutlookRunningForceClose.IsMatch(configText) Then
                ' TreatNullAsFalse is True here, so an unrecognised value counts as false and
                ' control falls through to the next key.
                If ValueAsBoolean(rxOutlookRunningForceClose.Match(configText).Groups("val").Value, True).GetValueOrDefault() Then
                    chkOutlookRunning.Checked = True
                    optOutlookRunningCloseWithoutPrompt.Checked = True
                    ' Exit Sub inside the Try still runs the Finally block, so the reopen key is
                    ' read for this path.
                    Exit Sub
                End If
            End If
            If rxOutlookRunningPromptClose.IsMatch(configText) Then
                ' The prompt-close key selects optOutlookRunningPromptAndWait, while the delay key
                ' below selects optOutlookRunningPromptAndClose.
                If ValueAsBoolean(rxOutlookRunningPromptClose.Match(configText).Groups("val").Value, True).GetValueOrDefault() Then
                    chkOutlookRunning.Checked = True
                    optOutlookRunningPromptAndWait.Checked = True
                    Exit Sub
                End If
            End If
            ' prompt, wait, close outlook
            If rxOutlookRunningPromptDelay.IsMatch(configText) Then
                Dim delayValue = rxOutlookRunningPromptDelay.Match(configText).Groups("val").Value
                ' A non-numeric delay leaves chkOutlookRunning unchecked, so the Finally block
                ' then skips the reopen key. Val converts the text to a number, so "30" becomes
                ' 30D.
                If IsNumeric(delayValue) Then
                    chkOutlookRunning.Checked = True
                    optOutlookRunningPromptAndClose.Checked = True
                    txtOutlookRunningDelayValue.Value = CDec(Val(delayValue))
                End If
            End If
        Finally
            ' Reopen is applied only while chkOutlookRunning is checked, as only then is it saved.
            ' A missing key keeps the unchecked state set above.
            If rxOutlookRunningReopen.IsMatch(configText) AndAlso chkOutlookRunning.Checked Then
                If ValueAsBoolean(rxOutlookRunningReopen.Match(configText).Groups("val").Value, True).GetValueOrDefault() Then
                    chkOutlookRunningReopenAfterForceClose.Checked = True
                Else
                    chkOutlookRunningReopenAfterForceClose.Checked = False
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' TreatNullAsFalse is False, so an unrecognised value such as "keep" returns Nothing, which
    ''' GetValueOrDefault(True) turns into True. Only a value recognised as false clears the
    ''' checkbox.
    ''' </summary>
    Private Sub DoOSTSliderPreserveExisting(configText As String)
        If rxOSTSliderPreserveSetting.IsMatch(configText) Then
            If ValueAsBoolean(rxOSTSliderPreserveSetting.Match(configText).Groups("val").Value, False).GetValueOrDefault(True) Then
                chkPreserveExistingValueFirst.Checked = True
            Else
                chkPreserveExistingValueFirst.Checked = False
            End If
        Else
            ' default behaviour is to preserve existing value
            chkPreserveExistingValueFirst.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Maps a free-text age to slider positions 1 to 6 by testing the patterns in order; the first
    ''' hit wins. The tests are case-sensitive and unanchored. "6 months" fails the 1- and 3-month
    ''' tests and matches "6\s*m", giving 3. "one year" gives 4. "18 months" matches nothing and
    ''' falls to 6. A missing key gives 3.
    ''' </summary>
    Private Sub DoOSTSlider2013(configText As String)
        If rxOSTSlider2013.IsMatch(configText) Then
            Dim ageValue As String = rxOSTSlider2013.Match(configText).Groups("val").Value
            If Regex.IsMatch(ageValue, "(?:1|one)\s*(?:m|ms|month|months)|(?:30|thirty)\s*(?:d|ds|day|days)") Then
                trkOstAge2013.Value = 1
            ElseIf Regex.IsMatch(ageValue, "(?:3|three)\s*(?:m|ms|month|months)|(?:90|ninty|ninety)\s*(?:d|ds|day|days)") Then
                trkOstAge2013.Value = 2
            ElseIf Regex.IsMatch(ageValue, "(?:6|six)\s*(?:m|ms|month|months)|(?:180|one\s*(?:hundred)?\s*eighty)\s*(?:d|ds|day|days)") Then
                trkOstAge2013.Value = 3
            ElseIf Regex.IsMatch(ageValue, "(?:12|twelve)\s*(?:m|ms|month|months)|(?:1|one)\s*(?:y|yr|year|years)") Then
                trkOstAge2013.Value = 4
            ElseIf Regex.IsMatch(ageValue, "(?:24|twenty\s*four)\s*(?:m|ms|month|months)|(?:2|two)\s*(?:y|yr|year|years)") Then
                trkOstAge2013.Value = 5
            Else
                trkOstAge2013.Value = 6
            End If
            Exit Sub
        End If
        ' default / missing value...
        trkOstAge2013.Value = 3
    End Sub
    ''' <summary>
    ''' Uses the same ordered scheme as the 2013 slider, with positions 1 to 9 starting at three
    ''' days. "30 days" is not caught by the three-day test, because "3" must be followed by
    ''' optional spaces and then a d, so it reaches the month test and gives 4. Unmatched text gives
    ''' 9, and a missing key gives 6.
    ''' </summary>
    Private Sub DoOSTSlider2016(configText As String)
        If rxOSTSlider2016.IsMatch(configText) Then
            Dim ageValue As String = rxOSTSlider2016.Match(configText).Groups("val").Value
            If Regex.IsMatch(ageValue, "(?:3|three|tres|tre)\s*(d|ds|day|days)") Then
                trkOstAge2016.Value = 1
            ElseIf Regex.IsMatch(ageValue, "(?:1|one)\s*(?:week|weeks|w|wk|wks)|(?:7|seven)\s*(?:d|ds|day|days)") Then
                trkOstAge2016.Value = 2
            ElseIf Regex.IsMatch(ageValue, "(?:2|two)\s*(?:week|weeks|w|wk|wks)|(?:14|fourteen)\s*(?:d|ds|day|days)") Then
                trkOstAge2016.Value = 3
            ElseIf Regex.IsMatch(ageValue, "(?:1|one)\s*(?:m|ms|month|months)|(?:30|thirty)\s*(?:d|ds|day|days)") Then
                trkOstAge2016.Value = 4
            ElseIf Regex.IsMatch(ageValue, "(?:3|three)\s*(?:m|ms|month|months)|(?:90|ninty|ninety)\s*(?:d|ds|day|days)") Then
                trkOstAge2016.Value = 5
            ElseIf Regex.IsMatch(ageValue, "(?:6|six)\s*(?:m|ms|month|months)|(?:180|one\s*(?:hundred)?\s*eighty)\s*(?:d|ds|day|days)") Then
                trkOstAge2016.Value = 6
            ElseIf Regex.IsMatch(ageValue, "(?:12|twelve)\s*(?:m|ms|month|months)|(?:1|one)\s*(?:y|yr|year|years)") Then
                trkOstAge2016.Value = 7
            ElseIf Regex.IsMatch(ageValue, "(?:24|twenty\s*four)\s*(?:m|ms|month|months)|(?:2|two)\s*(?:y|yr|year|years)") Then
                trkOstAge2016.Value = 8
            Else
                trkOstAge2016.Value = 9
            End If
            Exit Sub
        End If
        trkOstAge2016.Value = 6
    End Sub
    Private Sub DoShowDialog(configText As String)
        ' Only the exact value "yes", in any case, checks the box; "true" or "1" leave it
        ' unchecked.
        If rxShowDialog.IsMatch(configText) Then
            chkShowUpdateWindow.Checked = False ' make sure values are refreshed, as we already run the class event when setting the checked bool - even to false
            chkShowUpdateWindow.Checked = rxShowDialog.Match(configText).Groups("val").Value.Equals("yes", StringComparison.OrdinalIgnoreCase)
            If chkShowUpdateWindow.Checked Then
                ' Default text is selected first. A text key then selects custom text and a bitmap
                ' key selects the bitmap option. If both keys are present, both assignments run
                ' with the bitmap last, and both text fields are filled.
                optUseDefaultText.Checked = True
                If rxDialogText.IsMatch(configText) Then
                    optUseCustomText.Checked = True
                    txtCustomText.Text = rxDialogText.Match(configText).Groups("val").Value
                End If
                If rxDialogBitmap.IsMatch(configText) Then
                    optUseBitmap.Checked = True
                    txtBitmapLocation.Text = rxDialogBitmap.Match(configText).Groups("val").Value
                End If
            End If
        Else
            chkShowUpdateWindow.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' An anonymous-auth value starting with "y" sets that checkbox and returns before any
    ''' encryption key is read. Otherwise the encryption option falls back to Default unless the
    ''' value is exactly "yes" or "no".
    ''' </summary>
    Private Sub DoRPCEncryption(configText As String)
        chkMapiAuthAnon.Checked = False
        If rxMapiAuthAnon.IsMatch(configText) AndAlso rxMapiAuthAnon.Match(configText).Groups("val").Value.StartsWith("y", StringComparison.OrdinalIgnoreCase) Then

            chkMapiAuthAnon.Checked = True
            Exit Sub

        ElseIf rxRPCEncryption.IsMatch(configText) Then
            optRPCEncryptDefault.Checked = True
            ' The value is lowered, so "Yes" selects ForceOn. Any other value keeps the Default
            ' option chosen just above.
            Select Case rxRPCEncryption.Match(configText).Groups("val").Value.ToLower
                Case "yes"
                    optRPCEncryptForceOn.Checked = True
                Case "no"
                    optRPCEncryptForceOff.Checked = True
            End Select
            Exit Sub
        End If
        ' no rpc encryption setting found, default to preserve existing
        optRPCEncryptDefault.Checked = True
    End Sub
    Private Sub DoRenameProfile(configText As String)
        ' default disabled / false
        chkRenameProfileAfterUpdate.Checked = False
        ' Only an exact "yes", in any case, enables renaming; a missing key or any other value
        ' leaves it off.
        If rxRenameProfile.IsMatch(configText) Then chkRenameProfileAfterUpdate.Checked = rxRenameProfile.Match(configText).Groups("val").Value.Equals("yes", StringComparison.OrdinalIgnoreCase)
    End Sub


    ''' <summary>
    ''' All three combos start at index 0. The download and public-folder-favourites keys are read
    ''' only when the cached-mode key itself is present. An unrecognised value keeps index 0.
    ''' </summary>
    Private Sub DoCachedMode(configText As String)
        cboUpdateMode.SelectedIndex = 0
        cboHeaderMode.SelectedIndex = 0
        cboPFFavorites.SelectedIndex = 0

        ' Setting cboUpdateMode to 2 or 3 raises cboUpdateMode_SelectedIndexChanged, which
        ' disables the other two combos.
        If rxCachedMode.IsMatch(configText) Then
            Select Case rxCachedMode.Match(configText).Groups("val").Value.ToLower
                Case "preserveexisting"                 ' recommended mode
                    cboUpdateMode.SelectedIndex = 0
                Case "forceon"
                    cboUpdateMode.SelectedIndex = 1
                Case "forceoff"
                    cboUpdateMode.SelectedIndex = 2
                Case "forceremove"
                    cboUpdateMode.SelectedIndex = 3
            End Select
            If rxcachedModeDownloadOption.IsMatch(configText) Then
                Select Case rxcachedModeDownloadOption.Match(configText).Groups("val").Value.ToLower
                    Case "default"
                        cboHeaderMode.SelectedIndex = 0
                    Case "headersonly"
                        cboHeaderMode.SelectedIndex = 1
                    Case "full"
                        ' "full" maps to index 3 and "headersthenfull" to 2, so the combo lists
                        ' headers-then-full before full.
                        cboHeaderMode.SelectedIndex = 3
                    Case "headersthenfull" ' recommended mode
                        cboHeaderMode.SelectedIndex = 2
                End Select
            End If
            If rxcachedModePFFavs.IsMatch(configText) Then
                Select Case rxcachedModePFFavs.Match(configText).Groups("val").Value.ToLower
                    Case "default"
                        cboPFFavorites.SelectedIndex = 0
                    Case "yes"
                        cboPFFavorites.SelectedIndex = 1
                    Case "no" ' recommended
                        cboPFFavorites.SelectedIndex = 2
                End Select
            End If
        End If
    End Sub

    Private Sub DoPSTReconnect(configText As String)
        ' Filling the location raises txtPSTLocation_TextChanged, which enables the copy-locally
        ' checkbox only when the text is non-empty.
        txtPSTLocation.Text = ""
        If rxpstReconnectLoc.IsMatch(configText) Then
            txtPSTLocation.Text = rxpstReconnectLoc.Match(configText).Groups("val").Value
        End If


        chkCopyPSTLocallyBeforeReconnect.Checked = False
        If rxpstReconnectCopyLocal.IsMatch(configText) Then   ' by default do not copy pst files to local machine before reconnecting
            chkCopyPSTLocallyBeforeReconnect.Checked = rxpstReconnectCopyLocal.Match(configText).Groups("val").Value.Equals("yes", StringComparison.OrdinalIgnoreCase)
        End If
    End Sub

    Private Sub DoRemoveServices(configText As String)
        txtServicesToRemove.Text = ""
        If rxRemoveServices.IsMatch(configText) Then
            txtServicesToRemove.Text = rxRemoveServices.Match(configText).Groups("val").Value
        End If
    End Sub

    Private Sub DoRegistryBackup(configText As String)
        chkDoRegBackup.Checked = False
        If rxDoRegistryBackup.IsMatch(configText) Then
            ' The string group is compared with the number 1, so VB compares them numerically: "1"
            ' checks the box and "0" clears it. A non-numeric value raises a cast error.
            chkDoRegBackup.Checked = rxDoRegistryBackup.Match(configText).Groups("val").Value = 1
        End If
    End Sub

    Private Sub DoMapiBackup(configText As String)
        chkDoMapiBackup.Checked = False
        If rxDoMapiBackup.IsMatch(configText) Then
            chkDoMapiBackup.Checked = rxDoMapiBackup.Match(configText).Groups("val").Value = 1
        End If
    End Sub

    Private Sub DoPreScript(configText As String)
        chkPreScriptWait.Checked = False
        txtPreScript.Text = ""
        txtPreScriptParameters.Text = ""
        If rxPreScript.IsMatch(configText) Then
            ' All three groups come from the first match of the same pattern. The wait box is
            ' checked only when the wait group is exactly "wait", in any case.
            chkPreScriptWait.Checked = rxPreScript.Match(configText).Groups("wait").Value.Equals("wait", StringComparison.OrdinalIgnoreCase)
            txtPreScript.Text = rxPreScript.Match(configText).Groups("script").Value
            txtPreScriptParameters.Text = rxPreScript.Match(configText).Groups("params").Value
        End If
    End Sub

    Private Sub DoPostScript(configText As String)
        chkPostScriptWait.Checked = False
        txtPostScript.Text = ""
        txtPostScriptParameters.Text = ""
        If rxPostScript.IsMatch(configText) Then
            chkPostScriptWait.Checked = rxPostScript.Match(configText).Groups("wait").Value.Equals("wait", StringComparison.OrdinalIgnoreCase)
            txtPostScript.Text = rxPostScript.Match(configText).Groups("script").Value
            txtPostScriptParameters.Text = rxPostScript.Match(configText).Groups("params").Value
        End If
    End Sub

    Private Sub DoLogPath(configText As String)
        txtLogsPath.Text = ""
        If rxlogpath.IsMatch(configText) Then
            txtLogsPath.Text = rxlogpath.Match(configText).Groups("val").Value
        End If
    End Sub

    ''' <summary>
    ''' Starts at "do not gather" with a timeout of 0. A value of "0" keeps that state, and any
    ''' other value selects gathering. The timeout key is read only when gathering is selected.
    ''' </summary>
    Private Sub DoMailboxDetails(configText As String)
        optDoNotGatherMailboxDetails.Checked = True
        txtTimeout.Text = 0
        If rxGetMailboxDetails.IsMatch(configText) Then
            ' Changing these options raises optDoNotGatherMailboxDetails_CheckedChanged, which
            ' enables the timeout box to match.
            optGatherMailboxDetails.Checked = Not rxGetMailboxDetails.Match(configText).Groups("val").Value.Equals("0", StringComparison.OrdinalIgnoreCase)
            If optGatherMailboxDetails.Checked Then
                If rxGetMailboxDetailsTimeout.IsMatch(configText) Then
                    txtTimeout.Text = rxGetMailboxDetailsTimeout.Match(configText).Groups("val").Value
                Else
                    txtTimeout.Text = 0
                End If
            End If
        End If
    End Sub

    Private Sub DoROHSettings(configText As String)
        ' Going through -1 before 0 makes the index change even when it was already 0, so
        ' SelectedIndexChanged runs for the reset value.
        cboROHUpdateMode.SelectedIndex = -1
        cboROHUpdateMode.SelectedIndex = 0
        chkROHModeEnabled.Checked = False
        txtExchangePrincipalName.Text = ""
        txtExchangeProxyServer.Text = ""
        chkUseSSLOnly.Checked = False
        chkUseExchangePrincipalName.Checked = False
        chkHTTPonFast.Checked = False
        chkHTTPonSlow.Checked = False
        cboROHAuthenticationMode.SelectedIndex = 0
        ' The RPC-over-HTTP detail keys are read only when the update-mode key exists. Without it,
        ' every control keeps the reset values above.
        If rxROHUpdateMode.IsMatch(configText) Then
            Select Case rxROHUpdateMode.Match(configText).Groups("val").Value.ToLower
                Case "forceroh"
                    cboROHUpdateMode.SelectedIndex = 1
                Case "forcestandard"
                    cboROHUpdateMode.SelectedIndex = 2
                Case "onlyifroh"
                    cboROHUpdateMode.SelectedIndex = 3
                Case "skipifroh"
                    cboROHUpdateMode.SelectedIndex = 4
            End Select
            If rxUseRPConHTTPS.IsMatch(configText) Then
                chkROHModeEnabled.Checked = rxUseRPConHTTPS.Match(configText).Groups("val").Value.Equals("yes", StringComparison.OrdinalIgnoreCase)
            End If

            If rxExchangeProxyServer.IsMatch(configText) Then
                txtExchangeProxyServer.Text = rxExchangeProxyServer.Match(configText).Groups("val").Value
            End If

            If rxUseSSLonly.IsMatch(configText) Then chkUseSSLOnly.Checked = rxUseSSLonly.Match(configText).Groups("val").Value.Equals("yes", StringComparison.OrdinalIgnoreCase)

            If rxAuthenticatePrincipalName.IsMatch(configText) Then
                chkUseExchangePrincipalName.Checked = rxAuthenticatePrincipalName.Match(configText).Groups("val").Value.Equals("yes", StringComparison.OrdinalIgnoreCase)
            End If

            If rxExchangePrincipalName.IsMatch(configText) Then
                txtExchangePrincipalName.Text = rxExchangePrincipalName.Match(configText).Groups("val").Value
            End If
            If rxHttpFirstOnFast.IsMatch(configText) Then
                chkHTTPonFast.Checked = rxHttpFirstOnFast.Match(configText).Groups("val").Value.Equals("yes", StringComparison.OrdinalIgnoreCase)
            End If
            If rxHttpFirstOnSlow.IsMatch(configText) Then
                chkHTTPonSlow.Checked = rxHttpFirstOnSlow.Match(configText).Groups("val").Value.Equals("yes", StringComparison.OrdinalIgnoreCase)
            End If

            ' The value is lowered: "basic" gives 0, "ntlm" 1 and "negotiate" 2. Any other value
            ' keeps the reset index 0.
            If rxProxyAuthStyle.IsMatch(configText) Then
                Select Case rxProxyAuthStyle.Match(configText).Groups("val").Value.ToLower
                    Case "basic" : cboROHAuthenticationMode.SelectedIndex = 0
                    Case "ntlm" : cboROHAuthenticationMode.SelectedIndex = 1
                    Case "negotiate" : cboROHAuthenticationMode.SelectedIndex = 2
                End Select
            End If
        End If
    End Sub


#End Region


    ''' <summary>
    ''' Each Do routine reads its keys from the same full text independently. Most reset their own
    ''' controls first, so loading a second file replaces the earlier file's values instead of
    ''' merging with them.
    ''' </summary>
    Public Sub LoadConfig(configText As String)
        ' load the settings from the configText
        ' basic settings page

        DoPUFFile(configText)
        DoShowDialog(configText)
        DoRPCEncryption(configText)
        DoRenameProfile(configText)
        ' advanced page

        DoCachedMode(configText)
        DoPSTReconnect(configText)
        DoLogPath(configText)
        DoMailboxDetails(configText)
        DoROHSettings(configText)
        DoRemoveServices(configText)
        DoMapiBackup(configText)
        DoRegistryBackup(configText)
        DoPreScript(configText)
        DoPostScript(configText)
        DoOSTSlider2013(configText)
        DoOSTSlider2016(configText)
        DoOSTSliderPreserveExisting(configText)
        DoOutlookRunning(configText)

        DoOL2016AutoDiscover(configText)
        DoSourceEnvironmentGuid(configText)

    End Sub


    Private Sub DoSourceEnvironmentGuid(configText As String)
        lblSourceOrgGuid.Text = ""
        ' The value is only displayed in a label and is cleared when the key is absent.
        If rxSourceEnvironmentGuid.IsMatch(configText) Then lblSourceOrgGuid.Text = rxSourceEnvironmentGuid.Match(configText).Groups("val").Value
    End Sub
    Private Sub DoOL2016AutoDiscover(configText As String)
        txtOL2016Autodiscover.Text = ""
        If rxOL2016AutoDiscover.IsMatch(configText) Then
            txtOL2016Autodiscover.Text = rxOL2016AutoDiscover.Match(configText).Groups("val").Value
        End If
    End Sub

    ''' <summary>
    ''' The file's full text is shown in txtConfigFile before the mixed-mode check. A file
    ''' containing the exact, case-sensitive text IsSameForest=yes ends the whole program through
    ''' End, and LoadConfig is never reached for it.
    ''' </summary>
    Private Sub btnBrowseConfigFile_Click(sender As Object, e As EventArgs) Handles btnBrowseConfigFile.Click
        Dim fdlg = New OpenFileDialog With {
            .Title = "Select an existing config file",
            .AddExtension = True,
            .CheckFileExists = True,
            .CheckPathExists = True,
            .DefaultExt = ".config",
            .DereferenceLinks = True,
            .Filter = "Profile Config Files (*.config)|*.config|All files (*.*)|*.*",
            .FilterIndex = 0,
            .Multiselect = False
        }
        If fdlg.ShowDialog(Me) = DialogResult.OK Then
            Dim contents As String = IO.File.ReadAllText(fdlg.FileName)
            txtConfigFile.Text = contents
            txtConfigFilePath.Text = fdlg.FileName
            If contents.Contains("IsSameForest=yes") Then
                MsgBox("You do not need to run this application when in mixed mode. The Mixed mode based Profile Configuration file is automatically configured by the Ellerix Mailbox Migration Manager. This application will now close.", MsgBoxStyle.Exclamation, "Not Supported")
                End
            End If

            LoadConfig(contents)

        End If
        fdlg = Nothing
    End Sub
    Private Sub chkShowUpdateWindow_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowUpdateWindow.CheckedChanged
        ' Keeps the show-update-window group usable only while its checkbox is checked.
        ' DoShowDialog also relies on this handler when it loads a file.
        grpShowUpdateWindow.Enabled = chkShowUpdateWindow.Checked
    End Sub

    ''' <summary>
    ''' One handler serves all three option buttons. Only the inputs belonging to the selected
    ''' option are enabled.
    ''' </summary>
    Private Sub optUseDefaultText_CheckedChanged(sender As Object, e As EventArgs) Handles optUseDefaultText.CheckedChanged, optUseBitmap.CheckedChanged, optUseCustomText.CheckedChanged

        txtCustomText.Enabled = optUseCustomText.Checked
        txtBitmapLocation.Enabled = optUseBitmap.Checked
        btnBrowseBitmap.Enabled = optUseBitmap.Checked
    End Sub

    ''' <summary>
    ''' A SaveFileDialog is used so that a new .puf name can be typed. If the chosen file does not
    ''' exist, an empty one is created, so the path shown always refers to an existing file. The
    ''' starting folder is the NetLogon share built from the logonserver environment value.
    ''' </summary>
    Private Sub btnBrowsePUFFile_Click(sender As Object, e As EventArgs) Handles btnBrowsePUFFile.Click
        Dim dlg = New SaveFileDialog With {
             .AddExtension = True,
             .CheckFileExists = False,
             .CheckPathExists = True,
             .DefaultExt = "puf",
             .Filter = "Profile Udpate Files (*.puf)|*.puf|All Files (*.*)|*.*",
            .FilterIndex = 0,
            .InitialDirectory = "\\" & Environ("logonserver") & "\NetLogon",
            .Title = "Select/create a .puf file..."
            }
        If dlg.ShowDialog = DialogResult.OK Then
            If Not IO.File.Exists(dlg.FileName) Then IO.File.CreateText(dlg.FileName).Close()
            txtPUFFile.Text = dlg.FileName
        End If
        dlg = Nothing
    End Sub

    ''' <summary>
    ''' Indexes 2 and 3 are the forceoff and forceremove modes, as mapped in DoCachedMode. For
    ''' these, the header and public-folder-favourites combos are disabled.
    ''' </summary>
    Private Sub cboUpdateMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUpdateMode.SelectedIndexChanged
        Select Case cboUpdateMode.SelectedIndex
            Case 2, 3
                cboHeaderMode.Enabled = False
                cboPFFavorites.Enabled = False
            Case Else
                cboHeaderMode.Enabled = True
                cboPFFavorites.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' The dialog opens at the current location if it is a folder, or at the parent folder if it is
    ''' a file; otherwise it opens at its default. Cancelling keeps the current text.
    ''' </summary>
    Private Sub btnBrowsePSTFolder_Click(sender As Object, e As EventArgs) Handles btnBrowsePSTFolder.Click
        Dim fdlg As New FolderBrowserDialog With {.Description = "Select the folder that contains PST files to be reconnected", .ShowNewFolderButton = True}
        If IO.Directory.Exists(txtPSTLocation.Text) Then
            fdlg.SelectedPath = txtPSTLocation.Text
        ElseIf IO.File.Exists(txtPSTLocation.Text) Then
            fdlg.SelectedPath = IO.Path.GetDirectoryName(txtPSTLocation.Text)
        End If
        If fdlg.ShowDialog = DialogResult.OK Then
            txtPSTLocation.Text = fdlg.SelectedPath
        End If
        fdlg = Nothing
    End Sub

    Private Sub txtPSTLocation_Load(sender As Object, e As EventArgs) Handles txtPSTLocation.Load

    End Sub

    Private Sub txtPSTLocation_TextChanged(sender As Object, e As EventArgs) Handles txtPSTLocation.TextChanged
        ' Copying PST files locally only applies when a PST location is set.
        chkCopyPSTLocallyBeforeReconnect.Enabled = Not String.IsNullOrEmpty(txtPSTLocation.Text)
    End Sub

    Private Sub btnBrowseLogsPath_Click(sender As Object, e As EventArgs) Handles btnBrowseLogsPath.Click
        ' Uses the same starting-folder logic as the PST browse: the existing folder, or the
        ' folder containing an existing file.
        Dim fdlg As New FolderBrowserDialog With {.Description = "Select the Logs folder to use...", .ShowNewFolderButton = True}
        If IO.Directory.Exists(txtLogsPath.Text) Then
            fdlg.SelectedPath = txtLogsPath.Text
        ElseIf IO.File.Exists(txtLogsPath.Text) Then
            fdlg.SelectedPath = IO.Path.GetDirectoryName(txtLogsPath.Text)
        End If
        If fdlg.ShowDialog = DialogResult.OK Then
            txtLogsPath.Text = fdlg.SelectedPath
        End If
        fdlg = Nothing
    End Sub

    Private Sub optDoNotGatherMailboxDetails_CheckedChanged(sender As Object, e As EventArgs) Handles optDoNotGatherMailboxDetails.CheckedChanged
        ' The handler is attached to the do-not-gather option but reads the gather option, so the
        ' timeout box is enabled only while gathering is selected.
        txtTimeout.Enabled = optGatherMailboxDetails.Checked
    End Sub
    Private Sub txtTimeout_KeyDown(sender As Object, e As KeyEventArgs) Handles txtTimeout.KeyDown
    End Sub
    Private Sub txtTimeout_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTimeout.KeyPress
        ' Suppresses every key that is not a digit or a control key such as Backspace.
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
        ' KeyPress runs before the pressed character is inserted, so the 1440 cap applies to the
        ' number already in the box.
        Dim timeoutValue As Integer
        If Integer.TryParse(txtTimeout.Text, timeoutValue) AndAlso timeoutValue > 1440 Then txtTimeout.Text = 1440
    End Sub
    Private Sub txtTimeout_TextChanged(sender As Object, e As EventArgs) Handles txtTimeout.TextChanged
    End Sub

    Private Sub chkUseExchangePrincipalName_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseExchangePrincipalName.CheckedChanged
        ' The principal-name box is enabled only while the checkbox is checked; DoROHSettings
        ' fills it regardless.
        txtExchangePrincipalName.Enabled = chkUseExchangePrincipalName.Checked
    End Sub
End Class
