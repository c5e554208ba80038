Imports System.IO
Imports System.Net
Imports Xunit

Public Class HttpRpcTests
    ''' <summary>
    ''' Sends one request and returns its status, the X-AuthToken response header and the body
    ''' bytes, even when the status is an error.
    ''' </summary>
    Private Shared Function Send(url As String, header As String, value As String, Optional body As Object() = Nothing) As (Code As Integer, Token As String, Data As Byte())
        Dim r = CType(WebRequest.Create(url), HttpWebRequest)
        If header IsNot Nothing Then r.Headers(header) = value
        If body IsNot Nothing Then
            r.Method = "POST"
            ' A body turns the request into a POST, and the array goes through FZ.Freeze: {args}
            ' for do and {args, value} for set.
            Dim b = FZ.Freeze(body).ToArray
            Using s = r.GetRequestStream : s.Write(b, 0, b.Length) : End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(r.GetResponse, HttpWebResponse)
        Catch ex As WebException
            ' An error status throws a WebException, but its Response still carries the status and
            ' body that the tests check.
            resp = CType(ex.Response, HttpWebResponse)
        End Try
        Dim ms As New MemoryStream
        resp.GetResponseStream.CopyTo(ms)
        resp.Close()
        Return (resp.StatusCode, resp.Headers("X-AuthToken"), ms.ToArray)
    End Function

    <Fact>
    Sub AConnectedCallerDoesGetsAndSetsWithItsTokenUntilItDisconnects()
        Dim store As New Dictionary(Of String, Object), done As New List(Of String)
        ' srv.Port is read only after Start, to build the URL.
        Using srv As New HttpRPC.HttpRpc("Api/HttpRpc", True, True, 0)
            ' A connection is accepted only when the X-AuthID header is "secret", and a wrong
            ' value gets 403.
            AddHandler srv.ConnectionRequest, Sub(o As Single, c As IPAddress, id As String, ByRef ok As Boolean, ByRef ex As Exception) ok = id = "secret"
            AddHandler srv.DoActionRequest, Sub(o As Single, n As String, a As Dictionary(Of String, Object), ByRef ok As Boolean, ByRef ex As Exception)
                                                ' Records the object name joined with the argument
                                                ' x, so "Work" with x = 42 gives "Work42".
                                                done.Add(n & a("x"))
                                                ok = True
                                            End Sub
            AddHandler srv.SetDataRequest, Sub(o As Single, n As String, a As Dictionary(Of String, Object), v As Object, ByRef ok As Boolean, ByRef ex As Exception)
                                               store(n) = v
                                               ok = True
                                           End Sub
            AddHandler srv.GetDataRequest, Sub(o As Single, n As String, a As Dictionary(Of String, Object), ByRef ok As Boolean, ByRef ex As Exception, ByRef ret As Object)
                                               ' For an unknown name, ok is False and ex is set, so
                                               ' getting "Size" returns 400 with a body whose
                                               ' FZ.Thaw result is that KeyNotFoundException.
                                               ok = store.TryGetValue(n, ret)
                                               If Not ok Then ex = New KeyNotFoundException(n)
                                           End Sub
            srv.Start()
            Dim api = $"http://127.0.0.1:{srv.Port}/Api/HttpRpc/"
            Assert.Equal(403, Send(api & "connect?utcOffset=0", "X-AuthID", "wrong").Code)
            ' The token comes from the X-AuthToken header of the connect reply, and every later
            ' call sends it back in the same header.
            Dim token = Send(api & "connect?utcOffset=0", "X-AuthID", "secret").Token
            Assert.NotNull(token)
            Dim args As New Dictionary(Of String, Object) From {{"x", 42}}
            Assert.Equal(200, Send(api & "do?objectName=Work&utcOffset=0", "X-AuthToken", token, {args}).Code)
            Assert.Equal({"Work42"}, done)
            Assert.Equal(200, Send(api & "set?objectName=Colour&utcOffset=0", "X-AuthToken", token, {args, "blue"}).Code)
            Assert.Equal("blue", FZ.Thaw(Send(api & "get?objectName=Colour&utcOffset=0", "X-AuthToken", token).Data))
            Dim missing = Send(api & "get?objectName=Size&utcOffset=0", "X-AuthToken", token)
            Assert.Equal(400, missing.Code)
            Assert.IsType(Of KeyNotFoundException)(FZ.Thaw(missing.Data))

            ' A call with no token header is refused with 401.
            Assert.Equal(401, Send(api & "do?objectName=Work&utcOffset=0", Nothing, Nothing, {args}).Code)
            Assert.Equal(200, Send(api & "disconnect", "X-AuthToken", token).Code)
            ' After disconnect, the same token gets 410.
            Assert.Equal(410, Send(api & "do?objectName=Work&utcOffset=0", "X-AuthToken", token, {args}).Code)
            ' done still holds one entry, so the rejected calls never reached DoActionRequest.
            Assert.Equal({"Work42"}, done)
        End Using
    End Sub
End Class
