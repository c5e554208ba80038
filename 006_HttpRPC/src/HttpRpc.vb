''' <summary>
''' Runs an HTTP remote-call endpoint on an HttpListener. A client calls connect with an X-AuthID
''' header and receives a token tied to its IP, then sends that token in X-AuthToken to the do, get
''' and set paths. Apart from two built-in names, those requests are handed to public events whose
''' handlers decide success and may return data or an exception. Start arms two pending receives,
''' and each OnContextReceived call re-arms one, filters the caller by IP, buffers the body and lets
''' ProcessRequest choose the route and build the ProcessRequestReturn that is written back. A
''' background thread started by Start removes expired tokens from the shared _connectionTokens
''' about every 60 seconds, under a lock, until Dispose sets _quitRequested and pulses it.
''' </summary>
Public Class HttpRpc
    Implements IDisposable
    ''' <summary>
    ''' Created in the constructor with anonymous authentication and a single prefix built from the
    ''' port and base URL; started by Start, stopped by Stop and aborted by Dispose.
    ''' </summary>
    Private ReadOnly _http As Net.HttpListener
    Public Event AuthTokenExpired(ByVal caller As Net.IPAddress, ByVal lastAuthID As String)
    Public Event ConnectionRequest(ByVal clientTimeOffset As Single, ByVal caller As Net.IPAddress, ByVal authID As String, ByRef accept As Boolean, ByRef exception As Exception)
    Public Event Disconnected(ByVal caller As Net.IPAddress)
    Public Event DoActionRequest(ByVal clientTimeOffset As Single, ByVal actionName As String, ByVal parameters As Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As Exception)
    Public Event GetDataRequest(ByVal clientTimeOffset As Single, ByVal getDataName As String, ByVal parameters As Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As Exception, ByRef returnData As Object)
    Public Event SetDataRequest(ByVal clientTimeOffset As Single, ByVal setDataName As String, ByVal parameters As Dictionary(Of String, Object), ByVal valueToSet As Object, ByRef success As Boolean, ByRef exception As Exception)
    ''' <summary>
    ''' Monitor object the sweep thread waits on between passes; Dispose pulses it so the thread
    ''' wakes and sees _quitRequested without waiting out the 60 s delay.
    ''' </summary>
    Private ReadOnly lockerCheckExpiredAuthTokensDelay As New Object()
    Private _allowLocalHostConnect As Boolean
    ''' <summary>
    ''' Token lifetime in seconds, compared against each token's age by CheckExpiredAuthTokens; the
    ''' default 3600 is one hour.
    ''' </summary>
    Private _authTokenExpireAfterS As Object = 3600
    ''' <summary>
    ''' Normalized by SetBaseUrl to either "" or a path starting with "/" without a trailing "/", so
    ''' every route is built as _baseURL &amp; "/connect" and so on.
    ''' </summary>
    Private _baseURL As String = "/"
    ''' <summary>
    ''' Outer key is the caller's IP, inner key an issued token mapped to its issue time. A caller
    ''' may hold several tokens, and a token only passes CheckAuthToken when it arrives from the IP
    ''' it was issued to.
    ''' </summary>
    Private _connectionTokens As Dictionary(Of Net.IPAddress, Dictionary(Of String, DateTime))
    ''' <summary>
    ''' Newest first, capped at 255 entries by AddException.
    ''' </summary>
    Private _exceptions As New List(Of RpcException)
    ''' <summary>
    ''' Set only by Dispose; ends the sweep loop and makes a failing EndGetContext return quietly.
    ''' </summary>
    Private _quitRequested As Boolean
    Private _started As Boolean
    Private _port As UInt16
    Private _AcceptAnyCaller As Boolean
    Private _acceptedCallers As List(Of Net.IPAddress)
    Private disposedValue As Boolean

    ''' <summary>
    ''' Instantiates a new HttpRpc instance using the <paramref name="baseUrl"/> for 
    ''' calls. If the port is 0, an unused port is found and used.
    ''' </summary>
    ''' <param name="baseUrl">The base URL to use for all calls, for example 'Api/HttpRpc'</param>
    ''' <param name="acceptAnyCaller">If set to true (default) access is given to 
    ''' calls not coming from an explicitly accepted <see cref="Net.IPAddress"/>
    ''' <para>If False, then an <see cref="Net.IPAddress"/> list should be provided in
    ''' <see cref="AcceptedCallers"/> that defines which <see cref="Net.IPAddress"/> 
    ''' are accepted.</para></param>
    ''' <param name="allowLocalHostConnect">If set to True (default), 
    ''' access is granted to the host machine where this <see cref="HttpRpc"/> instance
    ''' is running. If False, access to make 
    ''' calls from the host machine itself is denied.</param>
    ''' <param name="listenPort">The port number to listen to for calls, if 0 the first unused port is found and used.</param>
    Public Sub New(baseUrl As String, Optional acceptAnyCaller As Boolean = True, Optional allowLocalHostConnect As Boolean = True, Optional listenPort As UInt16 = 80)
        ' Delegates with an empty accepted list, then applies acceptAnyCaller; OnContextReceived
        ' reads AcceptAnyCaller on every request, so changing it later takes effect on the next
        ' call.
        Me.New(baseUrl, New Net.IPAddress() {}, allowLocalHostConnect, listenPort)
        Me.AcceptAnyCaller = acceptAnyCaller
    End Sub

    ''' <summary>
    ''' Instantiates a new HttpRpc instance using the <paramref name="baseUrl"/> for 
    ''' calls. If the port is 0. an unused port is found and used.
    ''' </summary>
    ''' <param name="baseUrl">The base URL to use for all calls, for example 'Api/HttpRpc'</param>
    ''' <param name="acceptedCallers">A list of <see cref="Net.IPAddress"></see>
    '''     that should be accepted to call the calls.</param>
    ''' <param name="allowLocalHostConnect">If set to True (default), 
    ''' access is granted to the host machine where this <see cref="HttpRpc"/> instance
    ''' is running. If False, access to make 
    ''' calls from the host machine itself is denied.</param>
    ''' <param name="listenPort">The port number to listen to for calls, if 0 the first unused port is found and used.</param>
    Public Sub New(baseUrl As String, Optional acceptedCallers As Net.IPAddress() = Nothing, Optional allowLocalHostConnect As Boolean = True, Optional listenPort As UInt16 = 80)
        If Not Net.HttpListener.IsSupported Then
            Throw New NotSupportedException($"The current operating system does not support the use of .NET's HttpListener class.")
        End If
        SetBaseUrl(baseUrl)
        _port = listenPort
        ' Port 0 is replaced by a port the OS reports free, so Port always returns the number
        ' actually listened on.
        If listenPort = 0 Then _port = GetUnusedPort()
        _connectionTokens = New Dictionary(Of Net.IPAddress, Dictionary(Of String, DateTime))
        _http = New Net.HttpListener
        _http.AuthenticationSchemes = Net.AuthenticationSchemes.Anonymous
        _http.Prefixes.Add("http://*:" & _port & _baseURL & "/")
        _allowLocalHostConnect = allowLocalHostConnect
        ' This is the same list instance returned by AcceptedCallers, so addresses can be added or
        ' removed after construction.
        _acceptedCallers = New List(Of Net.IPAddress)
        If AcceptAnyCaller Then
            Me.AcceptedCallers.Add(Net.IPAddress.Any)
        ElseIf acceptedCallers IsNot Nothing Then
            For Each acceptedCaller In acceptedCallers
                Me.AcceptedCallers.Add(acceptedCaller)
            Next
        End If
    End Sub

    Public ReadOnly Property Port As UInt16
        Get
            Return _port
        End Get
    End Property

    Private Function GetUnusedPort() As UInt16
        ' Binding to port 0 lets the OS assign a free port, read back from LocalEndpoint; the
        ' TcpListener is stopped at once so HttpListener can bind that port.
        Dim tcpList = New Net.Sockets.TcpListener(Net.IPAddress.Any, 0)
        tcpList.Start()
        Dim port As UInt16 = CUShort(CType(tcpList.LocalEndpoint, Net.IPEndPoint).Port)
        tcpList.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Maps the X-AuthToken header to a status: empty gives 401 "authentication/nulltoken", an IP
    ''' with no token group gives 404 "authentication/tokennotfound", a group lacking the token
    ''' raises AuthTokenExpired and gives 410, otherwise 200 with the content type left unchanged.
    ''' Example: once the sweep removes a caller's only token, its empty group is removed too, so
    ''' the client gets 404 and no event.
    ''' </summary>
    Private Function CheckAuthToken(caller As Net.IPAddress, headers As Collections.Specialized.NameValueCollection, ByRef resultingContentType As String) As Net.HttpStatusCode
        Dim authToken = headers("X-AuthToken")
        If String.IsNullOrEmpty(authToken) Then
            resultingContentType = "authentication/nulltoken"
            Return Net.HttpStatusCode.Unauthorized
        ElseIf _connectionTokens.ContainsKey(caller) Then
            If _connectionTokens(caller).ContainsKey(authToken) Then
                Return Net.HttpStatusCode.OK
            Else
                RaiseEvent AuthTokenExpired(caller, authToken)
                resultingContentType = "authentication/tokenexpired"
                Return Net.HttpStatusCode.Gone
            End If
        Else
            resultingContentType = "authentication/tokennotfound"
            Return Net.HttpStatusCode.NotFound
        End If
    End Function

    Private Sub CheckExpiredAuthTokens()
        While Not _quitRequested
            SyncLock _connectionTokens
                ' Runs under the same lock as connect and disconnect, so tokens are not added or
                ' removed mid-pass.
                For Each callerGroup In _connectionTokens.Values
                    Dim expired = callerGroup.Where(Function(__)
                                                        ' Age is measured from the Date.Now stored at
                                                        ' connect; with 3600, a token issued at time T is
                                                        ' removed by the first pass after T + 3600 s, so up
                                                        ' to about 60 s later.
                                                        Return DateTime.Now.Subtract(__.Value).TotalSeconds > _authTokenExpireAfterS
                                                    End Function)
                    If expired.Count = 0 Then Continue For

                    ' ToArray snapshots the lazy Where query before removing, because removing
                    ' from callerGroup while that query enumerates it would throw.
                    For Each expiredToken In expired.ToArray()
                        callerGroup.Remove(expiredToken.Key)
                    Next
                Next
                ' Dropping empty groups means later requests from such a caller get 404 from
                ' CheckAuthToken instead of 410.
                For Each emptyCallerGroup In _connectionTokens.
                    Where(Function(__) __.Value Is Nothing OrElse __.Value.Count = 0).ToArray()
                    _connectionTokens.Remove(emptyCallerGroup.Key)
                Next
            End SyncLock
            ' Avoids starting another 60 s wait once Dispose has asked the loop to end.
            If _quitRequested Then Exit While
            SyncLock lockerCheckExpiredAuthTokensDelay
                ' Wait releases the lock and returns after 60 000 ms or earlier when Dispose calls
                ' Pulse.
                Threading.Monitor.Wait(lockerCheckExpiredAuthTokensDelay, 60 * 1000)
            End SyncLock
        End While
    End Sub

    ''' <summary>
    ''' Completion callback for every BeginGetContext; each call handles one request from receive to
    ''' response.
    ''' </summary>
    Private Sub OnContextReceived(asyncResult As IAsyncResult)
        Dim context As Net.HttpListenerContext
        Try
            context = _http.EndGetContext(asyncResult)
        Catch ex As Exception When _quitRequested OrElse Not _http.IsListening
            Exit Sub
        Catch
            Throw
        End Try
        ' Re-armed before processing, so the next request can be received while this one is still
        ' being handled; handling of several requests may therefore overlap.
        _http.BeginGetContext(AddressOf OnContextReceived, Nothing)
        Dim remoteEndPoint = CType(context.Request.RemoteEndPoint, Net.IPEndPoint)
        ' A caller is admitted when AcceptAnyCaller is set, when its IP equals an entry in
        ' AcceptedCallers, or when local connects are allowed and the IP equals one from
        ' CommonUtils.LocalIPs(False, True) or IPv4 loopback 127.0.0.1.
        If AcceptAnyCaller OrElse
                AcceptedCallers.Any(Function(__) __.Equals(remoteEndPoint.Address)) OrElse
                (_allowLocalHostConnect AndAlso (CommonUtils.LocalIPs(False, True).Any(Function(__) __.Equals(remoteEndPoint.Address)) OrElse
                 remoteEndPoint.Address.Equals(System.Net.IPAddress.Loopback))) Then
            Dim data As New IO.MemoryStream
            If context.Request.HasEntityBody Then
                ' The whole body is copied in 4096-byte chunks into memory before any routing
                ' happens.
                Dim buffer(4095) As Byte
                Dim read = context.Request.InputStream.Read(buffer, 0, 4096)
                While read <> 0
                    data.Write(buffer, 0, read)
                    read = context.Request.InputStream.Read(buffer, 0, 4096)
                End While
                ' Rewound so ProcessRequest reads the body from its start.
                data.Position = 0
                context.Request.InputStream.Close()
            End If
            ' StatusCode is a property passed ByRef, so VB copies it in and writes
            ' ProcessRequest's final result back to the response after the call; a branch that
            ' never assigns result leaves the default 200.
            Dim resp = ProcessRequest(remoteEndPoint.Address,
                                       context.Request.Url,
                                       context.Request.QueryString,
                                       context.Request.Headers,
                                       context.Response.Headers,
                                       data,
                                       context.Response.StatusCode)
            ' Stream is Nothing on early returns such as auth failure or a bad utcOffset, and
            ' empty when no body was written; both cases take the else branch and send only status
            ' and content type.
            If resp.Stream IsNot Nothing AndAlso resp.Stream.Length <> 0 Then
                context.Response.ContentLength64 = resp.Stream.Length
                context.Response.ContentType = resp.ContentType
                resp.Stream.Position = 0
                ' Any exception while copying the body to the client is caught and ignored, so it
                ' does not escape the callback.
                Try
                    Dim buffer(4095) As Byte
                    Dim read = resp.Stream.Read(buffer, 0, 4096)
                    While read <> 0
                        context.Response.OutputStream.Write(buffer, 0, read)
                        read = resp.Stream.Read(buffer, 0, 4096)
                    End While
                    context.Response.OutputStream.Close()
                Catch ex As Exception

                End Try
            Else
                context.Response.ContentType = resp.ContentType
                context.Response.OutputStream.Close()
            End If
        Else
            ' Rejected callers get 403 with no body and never reach ProcessRequest.
            context.Response.StatusCode = Net.HttpStatusCode.Forbidden
            context.Response.Close()
        End If
    End Sub
    ''' <summary>
    ''' Routes by comparing AbsolutePath, ignoring case, with base URL plus /connect, /disconnect,
    ''' /do, /get or /set; any other path assigns no status and returns an empty body. The status
    ''' goes out through the ByRef result, the content type and body through the return value.
    ''' </summary>
    Private Function ProcessRequest(caller As Net.IPAddress, request As Uri, query As Collections.Specialized.NameValueCollection, requestHeaders As Collections.Specialized.NameValueCollection, responseHeaders As Collections.Specialized.NameValueCollection, data As IO.MemoryStream, ByRef result As Net.HttpStatusCode) As ProcessRequestReturn
        Dim resultStream As New IO.MemoryStream
        Dim resultingContentType = ""
        Dim objectName As String = ""

        If query IsNot Nothing Then
            ' objectName comes from the first query key equal to "objectName" ignoring case, and
            ' stays "" when absent.
            For Each queryKey In query.Keys.Cast(Of String)
                If queryKey.Equals("objectName", StringComparison.OrdinalIgnoreCase) Then
                    objectName = query(queryKey)
                    Exit For
                End If
            Next
        End If

        ' Starts as an empty dictionary so handlers receive non-null parameters when no body is
        ' sent.
        Dim arguments As New Dictionary(Of String, Object)
        Dim passedObjects As Object() = Nothing

        If request.AbsolutePath.Equals(_baseURL & "/connect", StringComparison.OrdinalIgnoreCase) Then
            ' Special case: Authenticate action.
            Dim authID = requestHeaders("X-AuthID")
            ' No X-AuthID header: 401 with an empty body; the ConnectionRequest event is not
            ' raised.
            If String.IsNullOrEmpty(authID) Then
                result = Net.HttpStatusCode.Unauthorized
            Else
                Dim accept As Boolean, ex As Exception = Nothing
                Dim utcOffset As Single
                ' Single.TryParse uses the current culture, and a missing utcOffset query value
                ' also fails; either way the reply is 400 with no body.
                If Not Single.TryParse(query("utcOffset"), utcOffset) Then
                    result = Net.HttpStatusCode.BadRequest
                    Return New ProcessRequestReturn(resultingContentType, Nothing)
                End If
                OnConnectionRequest(utcOffset, caller, authID, accept, ex)
                If accept Then
                    ' A new GUID string becomes the token, stored under the caller's IP with
                    ' Date.Now, which the sweep later compares against AuthTokenExpireAfterS.
                    Dim authToken = Guid.NewGuid().ToString()
                    SyncLock _connectionTokens
                        ' The inner dictionary uses a case-insensitive comparer, so a token sent
                        ' back in different letter case still matches.
                        If Not _connectionTokens.ContainsKey(caller) OrElse _connectionTokens(caller) Is Nothing Then _connectionTokens(caller) = New Dictionary(Of String, Date)(StringComparer.OrdinalIgnoreCase)
                        _connectionTokens(caller)(authToken) = Date.Now
                    End SyncLock
                    ' The token travels in a response header; the body is just "AuthOK", and
                    ' AutoFlush makes Write reach resultStream without a later Flush.
                    responseHeaders.Add("X-AuthToken", authToken)

                    result = Net.HttpStatusCode.OK
                    resultingContentType = "text/plain"
                    Dim writer As New IO.StreamWriter(resultStream, System.Text.Encoding.UTF8) With {.AutoFlush = True}
                    writer.Write("AuthOK")
                Else
                    result = Net.HttpStatusCode.Forbidden
                    ' A denial always carries a body: the bytes from FZ.Freeze for the handler's
                    ' exception, or for a new UnauthorizedAccessException when the handler set
                    ' none.
                    resultingContentType = "object/exception"

                    If ex IsNot Nothing Then
                        Dim ToWrite As Byte() = FZ.Freeze(ex, True, Nothing).ToArray
                        resultStream.Write(ToWrite, 0, ToWrite.Length)
                    Else
                        Dim ToWrite As Byte() = FZ.Freeze(New UnauthorizedAccessException(), True, Nothing).ToArray
                        resultStream.Write(ToWrite, 0, ToWrite.Length)
                    End If
                End If
            End If
        ElseIf request.AbsolutePath.Equals(_baseURL & "/disconnect", StringComparison.OrdinalIgnoreCase) Then
            ' With no X-AuthToken header no branch assigns result, so the response keeps its
            ' current status and has an empty body.
            Dim authToken = requestHeaders("X-AuthToken")
            If Not String.IsNullOrEmpty(authToken) Then
                If _connectionTokens.ContainsKey(caller) Then
                    If _connectionTokens(caller).ContainsKey(authToken) Then
                        SyncLock _connectionTokens
                            ' Removing the last token leaves an empty group, which the next sweep
                            ' pass removes.
                            _connectionTokens(caller).Remove(authToken)
                            result = Net.HttpStatusCode.OK
                            OnDisconnected(caller)
                        End SyncLock
                    Else
                        result = Net.HttpStatusCode.Gone
                    End If
                Else
                    result = Net.HttpStatusCode.Gone
                End If
            End If
        ElseIf request.AbsolutePath.Equals(_baseURL & "/do", StringComparison.OrdinalIgnoreCase) OrElse
                    request.AbsolutePath.Equals(_baseURL & "/get", StringComparison.OrdinalIgnoreCase) OrElse
                    request.AbsolutePath.Equals(_baseURL & "/set", StringComparison.OrdinalIgnoreCase) Then
            ' From here on a token failure ends the request with CheckAuthToken's status and
            ' content type and no body.
            result = CheckAuthToken(caller, requestHeaders, resultingContentType)
            If result <> Net.HttpStatusCode.OK Then Return New ProcessRequestReturn(resultingContentType, Nothing)
            ' A non-zero data.Length counts as True; of the array returned by FZ.Thaw, element 0
            ' becomes the parameters dictionary and, for set only, element 1 the value.
            If data IsNot Nothing AndAlso data.Length Then
                passedObjects = FZ.Thaw(data)
                If passedObjects IsNot Nothing AndAlso passedObjects.Length Then
                    arguments = passedObjects(0)
                End If
            End If
            If request.AbsolutePath.Equals(_baseURL & "/do", StringComparison.OrdinalIgnoreCase) Then
                ' ConnectionTest answers 200 without raising DoActionRequest, so it succeeds
                ' whenever the token check passes.
                If objectName.Equals("ConnectionTest", StringComparison.OrdinalIgnoreCase) Then
                    ' Special case.
                    result = Net.HttpStatusCode.OK
                Else
                    Dim accept As Boolean, ex As Exception = Nothing, utcOffset As Single
                    ' Without a readable utcOffset the request is not accepted: BadRequest.
                    If Single.TryParse(query("utcOffset"), utcOffset) Then OnDoActionRequest(utcOffset, objectName, arguments, accept, ex)
                    If accept Then
                        result = Net.HttpStatusCode.OK
                    Else
                        result = Net.HttpStatusCode.BadRequest
                        If ex IsNot Nothing Then
                            resultingContentType = "object/exception"
                            Dim ToWrite As Byte() = FZ.Freeze(ex, True, Nothing).ToArray
                            resultStream.Write(ToWrite, 0, ToWrite.Length)
                        End If
                    End If
                End If
            ElseIf request.AbsolutePath.Equals(_baseURL & "/get", StringComparison.OrdinalIgnoreCase) Then
                If objectName.Equals("Time", StringComparison.OrdinalIgnoreCase) Then
                    ' Special case.
                    resultingContentType = "int64/datetime"
                    ' Writes the 8 bytes of the server's local Date.Now.Ticks in BitConverter's
                    ' machine byte order; no event is raised, but a valid token is still required.
                    resultStream.Write(BitConverter.GetBytes(Date.Now.Ticks), 0, 8)
                    result = Net.HttpStatusCode.OK
                Else
                    Dim accept As Boolean, ex As Exception = Nothing, returnObject As Object = Nothing, utcOffset As Single
                    ' Same rule as for do: an unreadable utcOffset leaves accept False, so the
                    ' reply is 400.
                    If Single.TryParse(query("utcOffset"), utcOffset) Then OnGetDataRequest(utcOffset, objectName, arguments, accept, ex, returnObject)
                    If accept Then
                        result = Net.HttpStatusCode.OK
                        ' A Nothing return value gives 200 with "object/null" and an empty body,
                        ' which lets a client tell a null result from a failure.
                        If returnObject IsNot Nothing Then
                            resultingContentType = "object/binary"
                            FZ.Freeze(returnObject, True, Nothing).CopyTo(resultStream)
                        Else
                            resultingContentType = "object/null"
                        End If
                    Else
                        result = Net.HttpStatusCode.BadRequest
                        If ex IsNot Nothing Then
                            resultingContentType = "object/exception"
                            Dim ToWrite As Byte() = FZ.Freeze(ex, True, Nothing).ToArray
                            resultStream.Write(ToWrite, 0, ToWrite.Length)
                        End If
                    End If
                End If
            ElseIf request.AbsolutePath.Equals(_baseURL & "/set", StringComparison.OrdinalIgnoreCase) Then
                Dim accept As Boolean, ex As Exception = Nothing, objectToSet As Object = Nothing, utcOffset As Single
                ' With fewer than two elements in the body's array, the handler receives Nothing
                ' as the value to set.
                If passedObjects IsNot Nothing AndAlso passedObjects.Length > 1 Then objectToSet = passedObjects(1)
                If Single.TryParse(query("utcOffset"), utcOffset) Then OnSetDataRequest(utcOffset, objectName, arguments, objectToSet, accept, ex)
                If accept Then
                    result = Net.HttpStatusCode.OK
                Else
                    result = Net.HttpStatusCode.BadRequest
                    If ex IsNot Nothing Then
                        resultingContentType = "object/exception"
                        Dim ToWrite As Byte() = FZ.Freeze(ex, True, Nothing).ToArray
                        resultStream.Write(ToWrite, 0, ToWrite.Length)
                    End If
                End If
            End If
        End If
        ' Rewound so OnContextReceived copies the body from its start and can use Length for
        ' ContentLength64.
        resultStream.Position = 0
        Return New ProcessRequestReturn(resultingContentType, resultStream)
    End Function

    ''' <summary>
    ''' Pairs the response content type with its body; a Nothing Stream means the reply carries no
    ''' body.
    ''' </summary>
    Public Structure ProcessRequestReturn
        Public ContentType As String
        Public Stream As IO.MemoryStream
        Public Sub New(contentType As String, stream As IO.MemoryStream)
            Me.ContentType = contentType
            Me.Stream = stream
        End Sub
    End Structure

    ''' <summary>
    ''' Examples: "Api/HttpRpc/" becomes "/Api/HttpRpc", "api//" becomes "/api" since TrimEnd
    ''' removes every trailing slash, and "" or "/" becomes "", so routes are "/connect" and so on.
    ''' </summary>
    Private Sub SetBaseUrl(baseUrl As String)
        _baseURL = baseUrl
        If String.IsNullOrEmpty(_baseURL) OrElse _baseURL = "/" Then
            _baseURL = ""
        Else
            If _baseURL.EndsWith("/") Then _baseURL = _baseURL.TrimEnd("/"c)
            If Not _baseURL.StartsWith("/") Then _baseURL = "/" & _baseURL
        End If
    End Sub

#Region " Exceptions "

    Public Sub AddException(Message As String, MethodName As String, ex As Exception)
        ' Both overloads build an RpcException and defer to AddException(RpcException) for
        ' storage.
        AddException(New RpcException(Message, ex, MethodName))
    End Sub
    Public Sub AddException(Message As String, ex As Exception)
        AddException(New RpcException(Message, ex))
    End Sub
    Public Sub AddException(ex As RpcException)
        ' Nothing is ignored, so the list never holds null entries.
        If ex IsNot Nothing Then
            SyncLock _exceptions
                ' Inserting at 0 keeps the newest first for LastException; when the count passes
                ' 255 the oldest, last entry is dropped, e.g. 255 + 1 = 256, then one removal
                ' leaves 255.
                _exceptions.Insert(0, ex)
            End SyncLock
            If _exceptions.Count > 255 Then
                SyncLock _exceptions
                    _exceptions.RemoveAt(_exceptions.Count - 1)
                End SyncLock
            End If
        End If
    End Sub
    Public Sub ClearExceptions()
        SyncLock _exceptions
            _exceptions.Clear()
        End SyncLock
    End Sub

#End Region

#Region " EventRaisers "

    ''' <summary>
    ''' The event raisers are overridable, so a subclass can decide requests without event handlers;
    ''' accept and exception start as False and Nothing, so a request nobody answers is denied.
    ''' </summary>
    Protected Overridable Sub OnConnectionRequest(clientTimeOffset As Single, caller As Net.IPAddress, authID As String, ByRef accept As Boolean, ByRef exception As Exception)
        RaiseEvent ConnectionRequest(clientTimeOffset, caller, authID, accept, exception)
    End Sub

    Protected Overridable Sub OnDisconnected(caller As Net.IPAddress)
        RaiseEvent Disconnected(caller)
    End Sub

    Protected Overridable Sub OnDoActionRequest(clientTimeOffset As Single, actionName As String, parameters As Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As Exception)
        RaiseEvent DoActionRequest(clientTimeOffset, actionName, parameters, success, exception)
    End Sub

    Protected Overridable Sub OnGetDataRequest(clientTimeOffset As Single, getDataName As String, parameters As Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As Exception, ByRef returnData As Object)
        RaiseEvent GetDataRequest(clientTimeOffset, getDataName, parameters, success, exception, returnData)
    End Sub

    Protected Overridable Sub OnSetDataRequest(clientTimeOffset As Single, setDataName As String, parameters As Dictionary(Of String, Object), valueToSet As Object, ByRef success As Boolean, ByRef exception As Exception)
        RaiseEvent SetDataRequest(clientTimeOffset, setDataName, parameters, valueToSet, success, exception)
    End Sub

#End Region

    Private ReadOnly _startLocker As New Object()
    ''' <summary>
    ''' Calls after the first do nothing until Stop; two receives are armed so two requests can
    ''' arrive before either callback re-arms.
    ''' </summary>
    Public Sub Start()
        SyncLock _startLocker
            If _started Then Exit Sub
            _http.Start()
            _http.BeginGetContext(AddressOf OnContextReceived, Nothing)
            _http.BeginGetContext(AddressOf OnContextReceived, Nothing)
            ' A background thread does not keep the process alive; it loops until Dispose sets
            ' _quitRequested.
            Call New Threading.Thread(AddressOf CheckExpiredAuthTokens) With {.Name = "HttpRPC.HttpRpc.CheckExpiredAuthTokens", .IsBackground = True}.Start()
            _started = True
        End SyncLock
    End Sub
    ''' <summary>
    ''' Stopping makes pending receives fail, and since IsListening is then False the callbacks
    ''' return quietly; issued tokens and the sweep thread remain.
    ''' </summary>
    Public Sub [Stop]()
        SyncLock _startLocker
            If Not _started Then Exit Sub
            _http.Stop()
            _started = False
        End SyncLock
    End Sub

    Public Property AcceptAnyCaller As Boolean
        Get
            Return _AcceptAnyCaller
        End Get
        Set(value As Boolean)
            _AcceptAnyCaller = value
        End Set
    End Property

    ''' <summary>
    ''' Live list read by OnContextReceived on every request; edits apply to the next call.
    ''' </summary>
    Public ReadOnly Property AcceptedCallers As List(Of Net.IPAddress)
        Get
            Return _acceptedCallers
        End Get
    End Property

    ''' <summary>
    ''' Read by the sweep on each pass, so a change applies within about 60 s, to tokens already
    ''' issued as well.
    ''' </summary>
    Public Property AuthTokenExpireAfterS As Integer
        Get
            Return _authTokenExpireAfterS
        End Get
        Set(value As Integer)
            _authTokenExpireAfterS = value
        End Set
    End Property

    Public ReadOnly Property LastException As RpcException
        Get
            ' Index 0 holds the newest entry because AddException inserts at the front.
            Return If(_exceptions.Count > 0, _exceptions(0), Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Default indexer: instance(5) returns up to five newest exceptions, newest first; the Byte
    ''' parameter limits a request to 255, the same as the list cap.
    ''' </summary>
    Default Public ReadOnly Property LastExceptions(count As Byte) As RpcException()
        Get
            Return _exceptions.Take(count).ToArray()
        End Get
    End Property

    Public ReadOnly Property Started As Boolean
        Get
            Return _started
        End Get
    End Property

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Set before Stop so receive callbacks failing because of the stop exit quietly,
                ' and so the sweep thread ends after the pulse below.
                _quitRequested = True
                Me.[Stop]()
                SyncLock lockerCheckExpiredAuthTokensDelay
                    ' Wakes the sweep thread from its 60 s wait so it can see _quitRequested and
                    ' end at once.
                    Threading.Monitor.Pulse(lockerCheckExpiredAuthTokensDelay)
                End SyncLock
                Try
                    ' Any exception from Abort is caught and ignored, so Dispose can still finish.
                    _http.Abort()
                Catch ex As Exception

                End Try

            End If
        End If
        ' Set even when disposing is False, so a second call does nothing.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
End Class
