' Checks Office 365 credentials before the user may leave a wizard page. The Validating handler
' first checks the account format. It then runs ValidateCredentials on a background thread and
' keeps pumping UI events while it waits, so the worker must use Invoke to show any dialog.
' ValidateCredentials creates or reuses a PowerShell proxy client, opens MSOnline and Exchange
' sessions, reads the tenant details and asks the user to confirm them. It then stores the proxy,
' session IDs and credentials in PageData, and any failure or cancellation sets e.Cancel so the
' page cannot be left.
Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.Proxies

Public Class pageSourceOffice365_02_EnvironmentCredentials

    ''' <summary>
    ''' Created on the first validation and kept afterwards, so later attempts reuse the same proxy
    ''' and any sessions it holds.
    ''' </summary>
    Private _proxy As Proxies.Powershell.ProxyClient

    ''' <summary>
    ''' Set only when ConnectToProxy returns Accepted, and while it is false each validation tries
    ''' to connect again.
    ''' </summary>
    Private _proxyConnected As Boolean

    ''' <summary>
    ''' The MSOL session ID is used to run Get-MgOrganization, and both IDs are published to later
    ''' pages through PageData.
    ''' </summary>
    Private _msolSessionID As Guid
    Private _exchSessionID As Guid

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub pageSourceOffice365_02_EnvironmentCredentials_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        If Me.DesignMode Then Exit Sub
        ' Only the presence of "@" is checked, so a value such as "a@" passes here and is left for
        ' the proxy to reject.
        If Not credsOffice365.Account.Contains("@") Then
            ValidatorError.SetError(credsOffice365, "The account field must be in the format of 'user@domain.com'.")
            e.Cancel = True
            Exit Sub
        End If
        OnPageBusy(Me, False)
        ' The worker receives the CancelEventArgs itself, and setting Cancel there counts only
        ' because the join loop below keeps this handler from returning until the thread has
        ' finished.
        Dim threadCheckCredentials As New Threading.Thread(Sub() ValidateCredentials(e))
        threadCheckCredentials.IsBackground = True
        threadCheckCredentials.Start()
        While Not threadCheckCredentials.Join(100) 'wait for the thread to join for 100 milliseconds (best not to block the main thread)
            My.Application.DoEvents() 'tell the main thread to do all of its event processing whilst we are waiting
        End While
        OnPageFree(Me)
    End Sub

    Private Sub ValidateCredentials(e As System.ComponentModel.CancelEventArgs)
        ' The cursor is saved here so that Finally restores it on every exit path, including the
        ' early Exit Sub statements.
        Dim currentCursor As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor

            If _proxy Is Nothing Then
                _proxy = New Proxies.Powershell.ProxyClient(True)
            End If
            ' AndAlso skips ConnectToProxy once the proxy is connected, and a code other than
            ' Accepted leaves the flag false without stopping validation.
            If Not _proxyConnected AndAlso _proxy.ConnectToProxy().Code = Net.HttpStatusCode.Accepted Then
                _proxyConnected = True
            End If
            Dim result As Proxies.Powershell.[Return]
            ' If an MSOL session already exists for this account and the page was validated
            ' before, the proxy is reused as is; otherwise the old session is closed and the check
            ' repeats while the close call returns a non-Boolean value. A failed close cancels the validation.
            Do
                result = _proxy.MSOLSessionExists(credsOffice365.Account)
                ' A session counts as existing only when the call returns OK and the CoreType
                ' value is True.
                If result.Code = Net.HttpStatusCode.OK AndAlso CType(result.Value, Proxies.CoreType).Value = True Then
                    If PageValidated Then
                        ' Exit Sub still runs Finally, which restores the cursor and calls
                        ' OnPageFree.
                        PageData("SourcePowershellProxy") = _proxy
                        Exit Sub
                    Else
                        result = _proxy.CloseMSOLPowershellSession(credsOffice365.Account)
                        If result.Code <> Net.HttpStatusCode.OK Then
                            Me.Invoke(Sub() KryptonMessageBox.Show(Me, "The existing MSOnline session could not be closed.", "Error connecting to MSOnline.", MessageBoxButtons.OK, MessageBoxIcon.Error))
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                Else
                    Exit Do
                End If
            Loop While result.ValueType IsNot GetType(Boolean)
            result = _proxy.ConnectToMSOLPowershell(credsOffice365.Account, credsOffice365.Password)
            If result.Code = Net.HttpStatusCode.OK Then
                _msolSessionID = result.SessionID
                PageData("SourcePowershellSessionID") = _msolSessionID
                ' A failed Exchange connection is not treated as an error, so
                ' SourceExchangeSessionID simply stays unset while the tenant lookup goes ahead.
                result = _proxy.ConnectToOffice365ExchangePowershell(credsOffice365.Account, credsOffice365.Password, "ps.outlook.com")
                If result.Code = Net.HttpStatusCode.OK Then
                    _exchSessionID = result.SessionID
                    PageData("SourceExchangeSessionID") = _exchSessionID
                End If

                ' The string array names the organization properties that the proxy should return.
                result = _proxy.CallMSOLPowershellScript(_msolSessionID, "Get-MgOrganization", New String() {"BusinessPhones", "City", "Country", "CountryLetterCode", "CreatedDateTime", "DisplayName", "Id", "OnPremisesLastSyncDateTime", "OnPremisesSyncEnabled", "PostalCode", "PreferredLanguage", "State", "Street", "TenantType", "VerifiedDomains"})
                If result.Code = Net.HttpStatusCode.OK Then
                    Dim theTenantInfo As Proxies.ComplexType = result.Value

                    Dim taskConfirm As New KryptonTaskDialog()
                    taskConfirm.WindowTitle = "Confirm Tenant Info"
                    taskConfirm.MainInstruction = "Tenant Details:"
                    ' Missing properties become empty strings, so for example a tenant with no
                    ' City shows "City: " in the dialog.
                    Dim displayName As String = If(theTenantInfo.PropValue("DisplayName")?.ToString(), "")
                    Dim city As String = If(theTenantInfo.PropValue("City"), "").ToString()
                    Dim state As String = If(theTenantInfo.PropValue("State"), "").ToString()
                    Dim postalCode As String = If(theTenantInfo.PropValue("PostalCode"), "").ToString()
                    taskConfirm.Content = "Name: " & displayName & vbCrLf & "City: " & city & vbCrLf & "State: " & state & vbCrLf & "Post Code: " & postalCode
                    taskConfirm.Icon = MessageBoxIcon.Information
                    taskConfirm.CommonButtons = TaskDialogButtons.OK Or TaskDialogButtons.Cancel
                    taskConfirm.FooterText = "Please confirm that the tenant details are correct."
                    ' The dialog runs on the UI thread with the parent form as owner. Cancel
                    ' clears PageValidated, so on the next attempt the existing MSOL session is
                    ' closed and opened again.
                    If Me.Invoke(Function() taskConfirm.ShowDialog(Me.ParentForm)) = DialogResult.Cancel Then
                        e.Cancel = True
                        PageValidated = False
                        Exit Sub
                    End If

                    ' These PageData keys are the values later pages use, and they are written
                    ' only after the user has confirmed the tenant.
                    PageData("SourceO365TenantName") = theTenantInfo.PropValue("DisplayName")
                    PageData("SourcePowershellProxy") = _proxy
                    PageData("SourcePowershellUsername") = credsOffice365.Account
                    PageData("SourcePowershellPassword") = credsOffice365.Password
                    PageData("O365Credentials") = credsOffice365
                    PageValidated = True
                Else
                    ' For exception results only the simplified message is shown, and any other
                    ' value is shown through ToString.
                    If result.ValueType Is GetType(Exception) Then
                        Me.Invoke(Sub() KryptonMessageBox.Show(Me, CType(result.Value.ToSimplifiedException(), Exception).Message, "Error retrieving company information from Office365", MessageBoxButtons.OK, MessageBoxIcon.Error))
                    Else
                        Me.Invoke(Sub() KryptonMessageBox.Show(Me, result.Value.ToString(), "Error retrieving company information from Office365", MessageBoxButtons.OK, MessageBoxIcon.Error))
                    End If
                    PageValidated = False
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                If result.ValueType Is GetType(Exception) Then
                    Me.Invoke(Sub() KryptonMessageBox.Show(Me, CType(result.Value.ToSimplifiedException(), Exception).Message, "Error connecting to MSOnline.", MessageBoxButtons.OK, MessageBoxIcon.Error))
                Else
                    Me.Invoke(Sub() KryptonMessageBox.Show(Me, result.Value.ToString(), "Error connecting to MSOnline.", MessageBoxButtons.OK, MessageBoxIcon.Error))
                End If
                PageValidated = False
                e.Cancel = True
                Exit Sub
            End If
        Catch ex As Exception
            ' Unexpected exceptions are shown with their full ToString text, including the stack
            ' trace.
            Me.Invoke(Sub() KryptonMessageBox.Show(Me, "An exception occurred when validating the credentials and working with powershell: " & vbCrLf & ex.ToString(), "An error occurred with Powershell", MessageBoxButtons.OK, MessageBoxIcon.Exclamation))
            e.Cancel = True
        Finally
            Cursor.Current = currentCursor
            ' OnPageFree also runs in the Validating handler after the join, so it is called twice
            ' for each validation.
            OnPageFree(Me)
        End Try
    End Sub
End Class
