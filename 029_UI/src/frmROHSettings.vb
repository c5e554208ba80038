''' <summary>
''' Lets the user edit proxy, authentication and credential settings, passed in and out as one
''' "key=value|key=value" string. The constructor parses that string into the controls, and
''' ToString, or the narrowing CType, writes them back in a fixed order. UpdateControls is the
''' shared validator: the text, checkbox, option, combo and OK-button handlers call it to clear the
''' highlights, then disable OK and mark in red each required input that is missing. SetConfigState
''' shows whether a password file is configured for the current proxy server. _initializing keeps
''' the combo handler quiet while the constructor fills the controls.
''' </summary>
Public Class frmROHSettings

    Private _initializing As Boolean = True
    Public Sub New(Optional ByVal InitialSettings As Object = Nothing, Optional ByVal Caption As String = "")

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        If TypeOf InitialSettings Is String Then
            ' The format is "key=value|key=value". Keys match in any case and unknown keys are
            ' ignored. Values must not contain "|", and entries without an "=" are skipped.
            Dim Svc() As String = CType(InitialSettings, String).Split("|"c)
            For Each s As String In Svc
                If s.IndexOf("=") < 0 Then Continue For
                ' The value is everything after the first "=", so "password=a=b" gives the value
                ' "a=b".
                Dim Setting As String = s.Substring(s.IndexOf("=") + 1)
                Select Case s.Substring(0, s.IndexOf("=")).ToLower()
                    Case "proxyserver"
                        txtProxyServer.Text = Setting
                    Case "usessl"
                        ' Boolean.Parse accepts "true" or "false" in any case; any other text
                        ' throws a FormatException, which escapes the constructor.
                        chkUseSSLOnly.Checked = Boolean.Parse(Setting)
                    Case "useprincipalname"
                        chkUseExchangePrincipalName.Checked = Boolean.Parse(Setting)
                    Case "principalname"
                        txtPrincipalName.Text = Setting
                    Case "usehttpfast"
                        chkHTTPonFast.Checked = Boolean.Parse(Setting)
                    Case "usehttpslow"
                        chkHTTPonSlow.Checked = Boolean.Parse(Setting)
                    Case "authmode"
                        ' Any SelectedIndexChanged raised here is ignored by its handler, because
                        ' _initializing is still True, so no message box appears during
                        ' construction.
                        cboROHAuthenticationMode.Text = Setting
                    Case "username"
                        txtUsername.Text = Setting
                    Case "password"
                        txtPassword.Text = Setting
                    Case "usingpwf"
                        If Boolean.Parse(Setting) Then
                            optPasswordFile.Checked = True
                        Else
                            optSharedAccess.Checked = True
                        End If
                End Select
            Next
        End If

        If Not String.IsNullOrEmpty(Caption) Then
            lbl1.Text = Caption
        End If
        ' This is cleared only after every control is filled, so the combo handler reacts only to
        ' later changes made by the user.
        _initializing = False
    End Sub

    Private Sub chkUseExchangePrincipalName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseExchangePrincipalName.CheckedChanged
        ' The principal name box is editable only while the option is checked, and UpdateControls
        ' then requires it to be non-empty.
        txtPrincipalName.Enabled = chkUseExchangePrincipalName.Checked
        UpdateControls()
    End Sub

    ''' <summary>
    ''' All ten keys are always written, with booleans as "True" or "False", which the constructor's
    ''' Boolean.Parse reads back. So passing this string to a new form restores the same state. No
    ''' "|" follows the last entry.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Properties As New System.Text.StringBuilder

        Properties.Append("proxyserver=").Append(txtProxyServer.Text).Append("|")
        Properties.Append("usessl=").Append(chkUseSSLOnly.Checked.ToString).Append("|")
        Properties.Append("useprincipalname=").Append(chkUseExchangePrincipalName.Checked.ToString).Append("|")
        Properties.Append("principalname=").Append(txtPrincipalName.Text).Append("|")
        Properties.Append("usehttpfast=").Append(chkHTTPonFast.Checked.ToString).Append("|")
        Properties.Append("usehttpslow=").Append(chkHTTPonSlow.Checked.ToString).Append("|")
        Properties.Append("authmode=").Append(cboROHAuthenticationMode.Text).Append("|")
        Properties.Append("usingpwf=").Append(optPasswordFile.Checked.ToString).Append("|")
        Properties.Append("username=").Append(txtUsername.Text).Append("|")
        Properties.Append("password=").Append(txtPassword.Text)

        Return Properties.ToString
    End Function

    ''' <summary>
    ''' Narrowing, so the conversion to String must be written explicitly; it gives exactly the
    ''' ToString text.
    ''' </summary>
    Public Shared Narrowing Operator CType(ByVal value As frmROHSettings) As String
        Return value.ToString
    End Operator

    ''' <summary>
    ''' Every highlight is reset to Color.Empty and OK is enabled first; each failed check below
    ''' then disables OK and marks its control. OK therefore stays enabled only when all checks
    ''' pass.
    ''' </summary>
    Private Sub UpdateControls()

        txtUsername.TextBorder.StateCommon.Border.Color1 = Color.Empty
        txtPassword.TextBorder.StateCommon.Border.Color1 = Color.Empty
        txtPrincipalName.TextBorder.StateCommon.Border.Color1 = Color.Empty
        txtProxyServer.TextBorder.StateCommon.Border.Color1 = Color.Empty
        btnPasswordFileConfig.StateCommon.Border.Color1 = Color.Empty

        optPasswordFile.StateCommon.ShortText.Color1 = Color.Empty
        optSharedAccess.StateCommon.ShortText.Color1 = Color.Empty

        btnOK.Enabled = True


        'panel must have filled in at least one authentication method
        If optSharedAccess.Checked Then
            'shared access
            If String.IsNullOrEmpty(txtUsername.Text) Then
                btnOK.Enabled = False
                txtUsername.TextBorder.StateCommon.Border.Color1 = Color.Red
            End If
            If String.IsNullOrEmpty(txtPassword.Text) Then
                btnOK.Enabled = False
                txtPassword.TextBorder.StateCommon.Border.Color1 = Color.Red
            End If
        ElseIf optPasswordFile.Checked Then
            'password file
            If Not frmPasswordFileConfig.Configured(txtProxyServer.Text) Then
                ' Configured is asked about the current proxy server text, so changing the server
                ' can make a file set up earlier stop counting.
                btnOK.Enabled = False
                btnPasswordFileConfig.StateCommon.Border.Color1 = Color.Red
            End If
        Else
            If Not optPasswordFile.Checked AndAlso Not optPasswordFile.Checked Then
                btnOK.Enabled = False
                optPasswordFile.StateCommon.ShortText.Color1 = Color.Red
                optSharedAccess.StateCommon.ShortText.Color1 = Color.Red
            End If
        End If

        ' A proxy server is required whichever authentication method is chosen.
        If String.IsNullOrEmpty(txtProxyServer.Text) Then
            btnOK.Enabled = False
            txtProxyServer.TextBorder.StateCommon.Border.Color1 = Color.Red
        End If

        If chkUseExchangePrincipalName.Checked Then
            If String.IsNullOrEmpty(txtPrincipalName.Text) Then
                btnOK.Enabled = False
                txtPrincipalName.TextBorder.StateCommon.Border.Color1 = Color.Red
            End If
        End If


        ' With no proxy server, neither authentication option can be chosen and the password-file
        ' option is unchecked, since the password file's name is built from the server.
        If (txtProxyServer.Text = "") Then
            optPasswordFile.Checked = False
            optPasswordFile.Enabled = False
            optSharedAccess.Enabled = False
        Else
            optPasswordFile.Enabled = True
            optSharedAccess.Enabled = True
        End If

        ' The button's status text is refreshed on every validation pass, so it follows edits to
        ' the proxy server.
        SetConfigState()
    End Sub

    ''' <summary>
    ''' Validating again when focus or the mouse reaches OK picks up changes that no other handler
    ''' reports, such as a password file created meanwhile.
    ''' </summary>
    Private Sub btnOK_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Enter, btnOK.MouseEnter
        UpdateControls()
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProxyServer.TextChanged, txtUsername.TextChanged, txtPrincipalName.TextChanged, txtPassword.TextChanged
        UpdateControls()
    End Sub

    Private Sub cboROHAuthenticationMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboROHAuthenticationMode.SelectedIndexChanged
        If Not _initializing Then
            ' Index 0 shows the message titled "Basic authentication mode", so this relies on the
            ' order of the combo's items.
            If cboROHAuthenticationMode.SelectedIndex = 0 Then
                MsgBox("Note that using BASIC authentication for ROH will always pop-up with a credentials dialog.  Ellerix will fill in credentials and automatically submit for you in this case using a window tracking utility.", MsgBoxStyle.Information, "Basic authentication mode")
            End If
            UpdateControls()
        End If
    End Sub

    Private Sub optSharedAccess_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSharedAccess.CheckedChanged
        ' The shared-access credentials can be edited only while their option is checked;
        ' resetting the colour clears the red mark left when no method was chosen.
        grpSharedAccess.Enabled = optSharedAccess.Checked
        optSharedAccess.StateCommon.ShortText.Color1 = Color.Empty
        UpdateControls()
    End Sub

    Private Sub optPasswordFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPasswordFile.CheckedChanged
        btnPasswordFileConfig.Enabled = optPasswordFile.Checked
        optPasswordFile.StateCommon.ShortText.Color1 = Color.Empty
        UpdateControls()
    End Sub

    Private Sub btnPasswordFileConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPasswordFileConfig.Click
        ' The file name is the proxy server text plus ".pwc", for example "proxy1" gives
        ' "proxy1.pwc".
        Dim frm As New frmPasswordFileConfig(txtProxyServer.Text & ".pwc")
        frm.ShowDialog(Me)
        ' After the modal dialog returns, the status is refreshed and the form is validated again,
        ' so OK reflects any file just saved.
        SetConfigState()
        UpdateControls()
        frm.Close()
        frm.Dispose()
    End Sub

    Private Sub SetConfigState()
        ' ExtraText shows the result under the button's caption: green when a file exists, maroon
        ' when it does not.
        If frmPasswordFileConfig.Configured(txtProxyServer.Text) Then
            btnPasswordFileConfig.Values.ExtraText = "password file exists"
            btnPasswordFileConfig.StateCommon.Content.LongText.Color1 = Color.Green
        Else
            btnPasswordFileConfig.Values.ExtraText = "not configured"
            btnPasswordFileConfig.StateCommon.Content.LongText.Color1 = Color.Maroon
        End If
    End Sub

    ''' <summary>
    ''' Load runs after the constructor, so the status matches the proxy server taken from the
    ''' initial settings.
    ''' </summary>
    Private Sub frmROHSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetConfigState()
    End Sub
End Class
