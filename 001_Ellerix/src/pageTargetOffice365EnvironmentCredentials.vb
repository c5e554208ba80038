' Checks Office 365 credentials when the page is validated and cancels validation when they are
' rejected. The Validating handler first checks the account format. It then runs
' ValidateCredentials on a background thread and waits for it while pumping UI messages, so the
' worker can show dialogs and set e.Cancel before the handler returns. The worker connects the
' PowerShell proxy, opens MSOnline and Exchange sessions, and reads tenant details for the user to
' confirm. It then stores the proxy, session IDs, credentials and tenant name in PageData. The
' proxy, its connected flag and the session IDs live in fields, so later validations reuse them.
Imports System.ComponentModel
Imports System.Net
Imports System.Threading

Public Class pageTargetOffice365EnvironmentCredentials
    Inherits ctlPageTemplate

    Private Sub pageTargetOffice365EnvironmentCredentials_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        ' At design time the check is skipped, so the designer never contacts the proxy or shows
        ' dialogs.
        If Me.DesignMode Then Exit Sub
        ' Only the presence of '@' is checked: "user" is rejected, while "a@b" passes on to the
        ' proxy.
        If Not Me.credsOffice365.Account.Contains("@") Then
            Me.ValidatorError.SetError(Me.credsOffice365, "The account field must be in the format of 'user@domain.com'.")
            e.Cancel = True
            Exit Sub
        End If
        OnPageBusy(Me, False)
        ' The worker writes e.Cancel directly, so the handler must not return until the thread has
        ' finished.
        Dim t = New Thread(Sub() ValidateCredentials(e))
        ' A background thread does not keep the process alive if a proxy call hangs at exit.
        t.IsBackground = True
        t.Start()
        ' Join(100) returns False while the worker runs. DoEvents lets the worker's Me.Invoke
        ' calls (message boxes and the tenant dialog) run on the UI thread, which a plain Join
        ' would block.
        While Not t.Join(100)
            My.Application.DoEvents()
        End While
        OnPageFree(Me)
    End Sub
    ''' <summary>
    ''' Kept across validations: the proxy is created once, and the flag is set only after
    ''' ConnectToProxy returns Accepted (202).
    ''' </summary>
    Dim _proxy As Proxies.Powershell.ProxyClient
    Dim _proxyConnected As Boolean
    Dim _msolSessionID, _exchSessionID As Guid
    Private Sub ValidateCredentials(e As CancelEventArgs)
        Dim prevCursor = System.Windows.Forms.Cursor.Current
        Try
            ' Save the previous cursor and set the wait cursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            '  Connect to proxy
            If _proxy Is Nothing Then _proxy = New Proxies.Powershell.ProxyClient(True)
            ' Short-circuit means ConnectToProxy is called only while not yet connected. Any other
            ' status leaves the flag False for a retry next time, and the method still goes on to
            ' the MSOnline calls.
            If Not _proxyConnected AndAlso _proxy.ConnectToProxy.Code = HttpStatusCode.Accepted Then
                _proxyConnected = True
            End If

            '  Connect to MSOnline
            Dim result As Proxies.Powershell.Return
            ' If a session already exists for this account, it is reused only when the page was
            ' validated before. Otherwise it is closed: a successful close goes on to connect, and a
            ' failed close cancels the validation.
            '  ... check if already connected
            result = _proxy.MSOLSessionExists(credsOffice365.Account)
            ' Both an OK status and a True value are needed: OK with False goes straight to
            ' connecting.
            If result.Code = HttpStatusCode.OK AndAlso CType(result.Value, Proxies.CoreType).Value = True Then
                ' Connection already exists, check if the page was already validated
                If PageValidated Then
                    ' Page already validated, reuse the proxy
                    PageData("TargetPowershellProxy") = _proxy
                    ' Exit Sub inside Try still runs Finally. e.Cancel stays False, so the already
                    ' validated page passes.
                    Exit Sub
                Else
                    ' Connection exists but the page is not validated, close the connection
                    result = _proxy.CloseMSOLPowershellSession(Me.credsOffice365.Account)
                    If result.Code <> HttpStatusCode.OK Then
                        ' Dialogs are shown through Invoke because this code runs on the worker
                        ' thread.
                        Me.Invoke(Sub() ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "The existing MSOnline session could not be closed.", "Error connecting to MSOnline.", MessageBoxButtons.OK, MessageBoxIcon.Error))
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If

            '  ... connect to MSOnline (make MSOL session)
            result = _proxy.ConnectToMSOLPowershell(credsOffice365.Account, credsOffice365.Password)
            If result.Code = HttpStatusCode.OK Then
                _msolSessionID = result.SessionID
                PageData("TargetPowershellSessionID") = _msolSessionID

                '   ... connect to Office365 Exchange (make Exchange session)
                result = _proxy.ConnectToOffice365ExchangePowershell(credsOffice365.Account, credsOffice365.Password, "ps.outlook.com")
                ' A failed Exchange connection does not cancel validation; the tenant query still
                ' runs on the MSOnline session, and no Exchange session ID is stored.
                If result.Code = HttpStatusCode.OK Then
                    _exchSessionID = result.SessionID
                    PageData("TargetExchangeSessionID") = _exchSessionID
                End If

                '   ...Query the tenant information
                result = _proxy.CallMSOLPowershellScript(_msolSessionID, "Get-MgOrganization", {"DisplayName", "City", "State", "PostalCode"})
                If result.Code = HttpStatusCode.OK Then
                    Dim tenantInfo = CType(result.Value, Proxies.ComplexType)

                    Dim tdTenant As ComponentFactory.Krypton.Toolkit.KryptonTaskDialog = New ComponentFactory.Krypton.Toolkit.KryptonTaskDialog()
                    tdTenant.WindowTitle = "Confirm Tenant Info"
                    tdTenant.MainInstruction = "Tenant Details:"
                    ' A missing property is shown as an empty string instead of throwing on
                    ' ToString.
                    Dim displayName As String = If(tenantInfo.PropValue("DisplayName"), "").ToString
                    Dim city As String = If(tenantInfo.PropValue("City"), "").ToString
                    Dim state As String = If(tenantInfo.PropValue("State"), "").ToString
                    Dim postalCode As String = If(tenantInfo.PropValue("PostalCode"), "").ToString
                    tdTenant.Content = "Name: " & displayName & vbNewLine & _
                                        "City: " & city & vbNewLine & _
                                        "State: " & state & vbNewLine & _
                                        "Post Code: " & postalCode
                    tdTenant.Icon = MessageBoxIcon.Information
                    tdTenant.CommonButtons = ComponentFactory.Krypton.Toolkit.TaskDialogButtons.OK Or ComponentFactory.Krypton.Toolkit.TaskDialogButtons.Cancel
                    tdTenant.FooterText = "Please confirm that the tenant details are correct."

                    ' Cancel rejects the tenant and clears PageValidated, so the next attempt
                    ' closes the existing session instead of reusing it.
                    If Me.Invoke(Function() tdTenant.ShowDialog(Me.ParentForm)) = DialogResult.Cancel Then
                        e.Cancel = True
                        Me.PageValidated = False
                        Exit Sub
                    End If
                    ' PageData is written only after the user confirms the tenant.
                    PageData("TargetO365TenantName") = tenantInfo.PropValue("DisplayName")
                    PageData("TargetPowershellProxy") = _proxy
                    PageData("TargetPowershellUsername") = Me.credsOffice365.Account
                    PageData("TargetPowershellPassword") = Me.credsOffice365.Password
                    PageData("O365Credentials") = Me.credsOffice365

                    Me.PageValidated = True

                Else
                    ' Exceptions are reduced with ToSimplifiedException; any other value is shown
                    ' as its text.
                    If result.ValueType = GetType(Exception) Then
                        Me.Invoke(Sub() ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, result.Value.ToSimplifiedException.Message, "Error retrieving company information from Office365", MessageBoxButtons.OK, MessageBoxIcon.Error))
                    Else
                        Me.Invoke(Sub() ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, result.Value.ToString, "Error retrieving company information from Office365", MessageBoxButtons.OK, MessageBoxIcon.Error))
                    End If
                    Me.PageValidated = False
                    e.Cancel = True
                End If


            Else
                '   Handle MSOnline connection error
                If result.ValueType = GetType(Exception) Then
                    Me.Invoke(Sub() ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, result.Value.ToSimplifiedException.Message, "Error connecting to MSOnline.", MessageBoxButtons.OK, MessageBoxIcon.Error))
                Else
                    Me.Invoke(Sub() ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, result.Value.ToString, "Error connecting to MSOnline.", MessageBoxButtons.OK, MessageBoxIcon.Error))
                End If
                Me.PageValidated = False
                e.Cancel = True
            End If
        Catch ex As Exception
            ' Any unexpected failure shows the full exception text, including the stack trace, and
            ' blocks the page.
            Me.Invoke(Sub() ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "An exception occurred when validating the credentials and working with powershell: " & vbNewLine & ex.ToString, "An error occurred with Powershell", MessageBoxButtons.OK, MessageBoxIcon.Exclamation))
            e.Cancel = True
        Finally
            ' Runs on every path, including the early Exit Sub statements, so the cursor and the
            ' page's busy state are always restored.
            System.Windows.Forms.Cursor.Current = prevCursor
            OnPageFree(Me)
        End Try

    End Sub

End Class
