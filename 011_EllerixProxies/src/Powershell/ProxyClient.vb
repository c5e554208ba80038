' Client side of the PowerShell proxy (PowershellProxy.exe): sends requests to its mailslot and waits for the reply on a slot named after this client.
Imports System.Net
Imports System.Threading
Imports Ellerix.CommonClasses.MailSlots

Namespace Powershell
    Public Class ProxyClient
        ''' <summary>
        ''' The fixed slot that every client writes requests to; replies come back on a separate
        ''' slot per client.
        ''' </summary>
        Public Const ProxySlotName As String = "Powershell.Proxy.SlotIn.v1.0.0.0"
        ''' <summary>
        ''' A new id for each client instance; it names the reply slot and goes into each Method's
        ''' CallerID.
        ''' </summary>
        Public ReadOnly CallerID As Guid = Guid.NewGuid
        Private WithEvents _in As MailSlotReader
        Private ReadOnly _out As New MailSlotWriter(ProxySlotName, 0)
        ''' <summary>
        ''' Maps method id to reply. An entry whose value is Nothing marks a call still waiting;
        ''' _in_DataArrived fills it and DoMethodCall removes it. The dictionary also serves as the
        ''' lock and the Monitor signal object.
        ''' </summary>
        Private ReadOnly _replies As New Dictionary(Of Guid, [Return])
        ''' <summary>
        ''' Set by ConnectToProxy on an Accepted reply. It is cleared by DisconnectFromProxy, or by
        ''' the watcher when the proxy slot disappears. While it is set, a second connect does not
        ''' start another watcher.
        ''' </summary>
        Private _connected As Boolean
        Public Event ProxyExited()

        ' Starts the proxy from this program's folder when it is not running.
        Public Sub New(Optional StartCallbackListener As Boolean = True)
            ' After starting the proxy, waits up to 300 tries of 100 ms (about 30 seconds) for its
            ' slot to appear, then throws.
            If Not _out.SlotExists Then
                Process.Start(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PowershellProxy.exe"))
                For i = 1 To 300
                    If _out.SlotExists Then Exit For
                    Thread.Sleep(100)
                Next
                If Not _out.SlotExists Then Throw New ApplicationException("Unable to connect or start the Proxy.  The connection name '" & ProxySlotName & "' never became available.")
            End If
            ' The reply slot is created even when the listener is not started; DoMethodCall starts
            ' the listener on first use.
            _in = New MailSlotReader(CallerID.ToString)
            If StartCallbackListener Then _in.Start()
        End Sub

        Private Function NewMethod(method As Method.Methods, sessionID As Guid, Optional immediate As Boolean = False) As Method
            Return New Method(method, CallerID, immediate) With {.SessionID = sessionID}
        End Function

        ''' <summary>
        ''' Sends one request and blocks until its reply arrives. Parameters are added, the method
        ''' id is registered as waiting, and the request is written; then the thread waits on
        ''' _replies while the proxy slot still exists.
        ''' </summary>
        Private Function DoMethodCall(m As Method, ParamArray parameters As (key As String, value As Object)()) As [Return]
            For Each p In parameters
                CType(m.MethodParameters, Dictionary(Of String, Object))(p.key) = p.value
            Next
            SyncLock _replies
                ' Registering before the write matters: _in_DataArrived discards any reply whose
                ' id is not already a key, so a fast reply would otherwise be lost.
                _replies(m.MethodID) = Nothing
            End SyncLock
            If Not _in.Started Then _in.Start()
            If _out.WriteData(CType(m, Byte()), False) Then
                SyncLock _replies
                    ' Monitor.Wait releases the lock while waiting, which lets _in_DataArrived
                    ' store the reply. The one-second timeout re-checks SlotExists, so a vanished
                    ' proxy ends the wait.
                    Do While _replies(m.MethodID) Is Nothing AndAlso _out.SlotExists
                        Monitor.Wait(_replies, 1000)
                    Loop
                    Dim r = _replies(m.MethodID)
                    ' The entry is removed whether or not a reply came, so a late reply for this
                    ' id finds no key and is dropped.
                    _replies.Remove(m.MethodID)
                    If r IsNot Nothing Then Return r
                End SyncLock
            End If
            ' Reached when the write fails or the proxy slot vanished without a reply; the caller
            ' gets ServiceUnavailable with a Boolean False value instead of an exception.
            Return New [Return](GetType(Boolean), HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, False)
        End Function

        Private Sub _in_DataArrived(data As Byte()) Handles _in.DataArrived
            ' Data that does not yield a Return is dropped, as is a reply whose id no call is
            ' waiting for.
            Dim r = TryCast(FZ.Thaw(data), [Return])
            If r Is Nothing Then Return
            SyncLock _replies
                If _replies.ContainsKey(r.OriginalMethodID) Then
                    _replies(r.OriginalMethodID) = r
                    ' PulseAll wakes every waiting call; each one re-checks its own id and waits
                    ' again if its reply is still missing.
                    Monitor.PulseAll(_replies)
                End If
            End SyncLock
        End Sub

        Public Function ConnectToProxy() As [Return]
            ' Connect is sent for immediate execution with no session (Guid.Empty).
            Dim r = DoMethodCall(NewMethod(Method.Methods.Connect, Guid.Empty, True))
            If r.Code = HttpStatusCode.Accepted AndAlso Not _connected Then
                _connected = True
                ' The watcher polls every 2 seconds. When the slot disappears while still
                ' connected, it clears _connected and raises ProxyExited once. As a background
                ' thread, it does not keep the process alive.
                Dim watcher As New Thread(Sub()
                                              Do While _connected AndAlso _out.SlotExists
                                                  Thread.Sleep(2000)
                                              Loop
                                              If _connected Then _connected = False : RaiseEvent ProxyExited()
                                          End Sub) With {.IsBackground = True, .Name = "ProxyWatcher"}
                watcher.Start()
            End If
            Return r
        End Function

        Public Function DisconnectFromProxy() As [Return]
            ' Cleared before the Disconnect call so the watcher ends without raising ProxyExited
            ' for a planned disconnect.
            _connected = False
            Dim r = DoMethodCall(NewMethod(Method.Methods.Disconnect, Guid.Empty, True))
            _in.CloseMailSlot()
            Return r
        End Function

        Public Function ConnectToExchangePowershell(username As String, password As String, exchangeServer As String, useSSL As Boolean, authType As PowershellAuthTypes, ParamArray cmdlets As String()) As [Return]
            Return DoMethodCall(NewMethod(Method.Methods.ConnectToExchangePowershell, Guid.Empty), ("username", username), ("password", password),
                                ("exchangeserver", exchangeServer), ("usessl", useSSL), ("authtype", authType), ("cmdlets", cmdlets))
        End Function

        Public Function ConnectToOffice365ExchangePowershell(username As String, password As String, endpoint As String, Optional cmdlets As String() = Nothing) As [Return]
            ' A Nothing cmdlets argument is sent as an empty array.
            Return DoMethodCall(NewMethod(Method.Methods.ConnectToOffice365ExchangePowershell, Guid.Empty), ("username", username), ("password", password), ("endpoint", endpoint), ("cmdlets", If(cmdlets, New String() {})))
        End Function

        Public Function ConnectToMSOLPowershell(username As String, password As String) As [Return]
            Return DoMethodCall(NewMethod(Method.Methods.ConnectToOffice365MSOLPowershell, Guid.Empty), ("username", username), ("password", password))
        End Function

        Public Function MSOLSessionExists(username As String) As [Return]
            ' Sends ConnectToOffice365MSOL with the key "user" rather than "username", marked for
            ' immediate execution, and returns the proxy's reply.
            Return DoMethodCall(NewMethod(Method.Methods.ConnectToOffice365MSOL, Guid.Empty, True), ("user", username))
        End Function

        Public Function CloseMSOLPowershellSession(sessionID As Guid) As [Return]
            Return DoMethodCall(NewMethod(Method.Methods.CloseMSOLPowershell, sessionID))
        End Function

        ''' <summary>
        ''' This overload closes by username and sends an empty session id; the other closes by
        ''' session id.
        ''' </summary>
        Public Function CloseMSOLPowershellSession(username As String) As [Return]
            Return DoMethodCall(NewMethod(Method.Methods.CloseMSOLPowershell, Guid.Empty), ("username", username))
        End Function

        Public Function CloseExchangePowershellSession(sessionID As Guid) As [Return]
            Return DoMethodCall(NewMethod(Method.Methods.CloseExchangePowershell, sessionID))
        End Function

        Public Function SetVariable(sessionID As Guid, name As String, value As Object) As [Return]
            Return DoMethodCall(NewMethod(Method.Methods.SetPSVariable, sessionID), ("varname", name), ("value", value))
        End Function

        Public Function GetVariable(sessionID As Guid, name As String, defaultValue As Object) As [Return]
            Return DoMethodCall(NewMethod(Method.Methods.GetPSVariable, sessionID), ("varname", name), ("default", defaultValue))
        End Function

        Public Function RemoveVariable(sessionID As Guid, name As String) As [Return]
            Return DoMethodCall(NewMethod(Method.Methods.RemovePSVariable, sessionID), ("varname", name))
        End Function

        Public Function ClearVariables(sessionID As Guid, ParamArray names As String()) As [Return]
            Return DoMethodCall(NewMethod(Method.Methods.ClearPSVariables, sessionID), ("varnames", names))
        End Function

        Public Function CallExchangePowershellScript(sessionID As Guid, script As String, Optional returnProperties As Boolean = True) As [Return]
            Return CallScript(Method.Methods.RunExchangePSScript, sessionID, script, returnProperties, Nothing)
        End Function

        Public Function CallExchangePowershellScript(sessionID As Guid, script As String, propsToGet As IEnumerable(Of String)) As [Return]
            Return CallScript(Method.Methods.RunExchangePSScript, sessionID, script, True, propsToGet)
        End Function

        Public Function CallMSOLPowershellScript(sessionID As Guid, script As String, Optional returnProperties As Boolean = True) As [Return]
            Return CallScript(Method.Methods.RunMSOLPowershellScript, sessionID, script, returnProperties, Nothing)
        End Function

        Public Function CallMSOLPowershellScript(sessionID As Guid, script As String, propsToGet As IEnumerable(Of String)) As [Return]
            Return CallScript(Method.Methods.RunMSOLPowershellScript, sessionID, script, True, propsToGet)
        End Function

        Private Function CallScript(method As Method.Methods, sessionID As Guid, script As String, returnProperties As Boolean, propsToGet As IEnumerable(Of String)) As [Return]
            ' propsToGet always travels as a case-insensitive HashSet, empty when the caller gives
            ' none, matching the set type that TypelessObject.CreateFromPSObjects takes.
            Return DoMethodCall(NewMethod(method, sessionID), ("script", script), ("returnproperties", returnProperties),
                                ("propstoget", New HashSet(Of String)(If(propsToGet, Enumerable.Empty(Of String)), StringComparer.OrdinalIgnoreCase)))
        End Function
    End Class
End Namespace
