Imports System.Text
Imports Ellerix.CommonClasses

''' <summary>
''' A list of tokens looked up by UPN, ignoring case, and mirrored to a compressed file that several
''' processes can share. Reads and writes of that file happen while a named mutex is held.
''' </summary>
<Serializable>
Public Class TokenCache
    Inherits List(Of Token)

    ''' <summary>
    ''' Read once per process from the settings key "TokenCacheLocation". When the key is not set,
    ''' it defaults to a file in the local application data folder.
    ''' </summary>
    Private Shared _cacheLocation As String = CType(PSBridge.Settings, SettingsManager.Properties).GetValue(Of String)("TokenCacheLocation", IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "psgraph.token.cache"))

    ''' <summary>
    ''' Written as the first string of the file. Records are read only when that string equals this
    ''' Guid.
    ''' </summary>
    Private Const CacheV1 As String = "C4A0B41A-C4FE-45BD-8AD1-3D5CC6F0832F"
    ''' <summary>
    ''' Holds UPNs deleted in memory since the last Save. Save uses them so that merging from the
    ''' file does not bring those entries back.
    ''' </summary>
    Private ReadOnly _removedUPNs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Holds a named system mutex for its whole lifetime, which serialises file access across
    ''' processes. It must be used in a Using block so the mutex is released.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable
        Private disposedValue As Boolean = False        ' To detect redundant calls
        Dim m As Threading.Mutex
        Sub New(Name As String)
            Try
                ' Characters that are not allowed in file names are replaced with underscores
                ' before the named mutex is created.
                For Each ch As Char In IO.Path.GetInvalidFileNameChars
                    Name = Name.Replace(ch, "_")
                Next
                m = New Threading.Mutex(False, Name)
                ' Blocks until the mutex is owned. If a previous owner exited without releasing
                ' it, WaitOne still grants ownership but throws AbandonedMutexException, and
                ' catching that lets the caller carry on.
                If m IsNot Nothing Then m.WaitOne()
            Catch ex As Threading.AbandonedMutexException
            End Try
        End Sub
        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If m IsNot Nothing Then
                        Try
                            ' Failures from ReleaseMutex are ignored so that Dispose still goes on
                            ' to dispose the handle.
                            m.ReleaseMutex()
                        Catch
                        End Try
                        m.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
    ''' <summary>
    ''' Only the file read happens under the mutex; decompressing and parsing happen after it is
    ''' released. Layout: the marker string, an Int32 count, then per token five strings (UPN, OID,
    ''' TID, access, refresh) and the expiry as Int64 ticks.
    ''' </summary>
    Sub New()
        Dim cdata As Byte() = Nothing
        Using mutex As New MutexThis("Ellerix.ModernAuth.TokenCache")
            If IO.File.Exists(_cacheLocation) Then cdata = IO.File.ReadAllBytes(_cacheLocation)
        End Using
        If cdata IsNot Nothing Then
            Using m As New IO.MemoryStream(Compression.SevenZipHelper.Decompress(cdata))
                Dim sr As New IO.BinaryReader(m)
                If New Guid(sr.ReadString()) = New Guid(CacheV1) Then
                    ' AddUpdateToken calls Save on every record, so loading n records writes the
                    ' file n times.
                    For i As Integer = 1 To sr.ReadInt32
                        Dim UPN As String = sr.ReadString
                        Dim OID As String = sr.ReadString
                        Dim TID As String = sr.ReadString
                        Dim AccessToken As String = sr.ReadString
                        Dim RefreshToken As String = sr.ReadString
                        ' A Date rebuilt from ticks alone has Kind Unspecified.
                        Dim ExpireDate As New Date(sr.ReadInt64)
                        AddUpdateToken(UPN, OID, TID, AccessToken, RefreshToken, ExpireDate)
                    Next
                End If
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Every UPN found in the file, plus those already in memory, is marked as removed before
    ''' clearing. This stops Save's merge from adding them back, so the file ends up with zero
    ''' tokens.
    ''' </summary>
    Public Overloads Sub Clear()
        _removedUPNs.UnionWith(ReLoad().Select(Function(t) t.UPN))
        MyBase.Clear()
        Save()
    End Sub

    Public Function AddUpdateToken(token As Token) As Token
        Return AddUpdateToken(token.UPN, token.OID, token.TID, token.AccessToken, token.RefreshToken, token.ExpireDateUTC)
    End Function
    ''' <summary>
    ''' An existing entry is matched by UPN, ignoring case. It is updated in place with the new
    ''' access token, refresh token and expiry, but keeps its own OID and TID. The newly built Token
    ''' is returned, not the stored instance. The constructor's checks throw before the list is
    ''' touched.
    ''' </summary>
    Public Function AddUpdateToken(UPN As String, OID As String, TID As String, AuthToken As String, RefreshToken As String, ExpireDateUTC As Date) As Token
        Dim nToken As New Token(UPN, OID, TID, AuthToken, RefreshToken, ExpireDateUTC)
        Dim tk = Me.FirstOrDefault(Function(t) t.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase))
        If tk IsNot Nothing Then
            tk.AccessToken = nToken.AccessToken
            tk.RefreshToken = nToken.RefreshToken
            tk.ExpireDateUTC = nToken.ExpireDateUTC
        Else
            Me.Add(nToken)
        End If
        Save()
        Return nToken
    End Function

    ''' <summary>
    ''' A miss reloads from the file to pick up tokens saved by other processes. If the UPN is still
    ''' absent, Nothing is returned.
    ''' </summary>
    Default Public ReadOnly Property Token(UPN As String) As Token
        Get
            Dim tk = Me.FirstOrDefault(Function(t) t.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase))
            If tk Is Nothing Then
                ReLoad()
                Return Me.FirstOrDefault(Function(t) t.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase))
            Else
                Return tk
            End If
        End Get
    End Property
    Public Function RemoveToken(UPN As String) As Boolean
        Dim tk = Me.FirstOrDefault(Function(t) t.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase))
        If tk IsNot Nothing Then
            ' The UPN is recorded so that Save does not restore the token from the file. Finally
            ' makes the save run even if Remove throws. The function returns True only when an
            ' entry was removed.
            _removedUPNs.Add(tk.UPN)
            Try
                Return Me.Remove(tk)
            Finally
                Save()
            End Try
        End If
        Return False
    End Function
    ''' <summary>
    ''' While holding the mutex, Save adds file tokens that are neither in memory nor marked
    ''' removed, then rewrites the whole file. For a UPN present in both, memory wins. Example: file
    ''' A, B; memory A', C; removed B gives A', C.
    ''' </summary>
    Public Sub Save()
        Using mutex As New MutexThis("Ellerix.ModernAuth.TokenCache")
            If IO.File.Exists(_cacheLocation) Then
                Using m As New IO.MemoryStream(Compression.SevenZipHelper.Decompress(IO.File.ReadAllBytes(_cacheLocation)))
                    Dim sr As New IO.BinaryReader(m)
                    If New Guid(sr.ReadString()) = New Guid(CacheV1) Then
                        For i As Integer = 1 To sr.ReadInt32
                            ' Arguments are evaluated left to right, which matches the order in
                            ' which the fields are written.
                            Dim nToken As New Token(sr.ReadString, sr.ReadString, sr.ReadString, sr.ReadString, sr.ReadString, New Date(sr.ReadInt64))
                            If Not _removedUPNs.Contains(nToken.UPN) AndAlso Not Me.Any(Function(t) t.UPN.Equals(nToken.UPN, StringComparison.OrdinalIgnoreCase)) Then Me.Add(nToken)
                        Next
                    End If
                End Using
            End If
            Using sw As New IO.MemoryStream
                Dim bw As New IO.BinaryWriter(sw)
                bw.Write(CacheV1)
                bw.Write(Count)

                For Each t In Me
                    bw.Write(t.UPN)
                    bw.Write(t.OID)
                    bw.Write(t.TID)
                    bw.Write(t.AccessToken)
                    bw.Write(t.RefreshToken)
                    bw.Write(t.ExpireDateUTC.Ticks)
                Next
                IO.File.WriteAllBytes(_cacheLocation, Compression.SevenZipHelper.Compress(sw.ToArray()))
                ' The removed set is cleared only after the write succeeds. If writing throws, the
                ' entries stay marked.
                _removedUPNs.Clear()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Unlike Save, values from the file overwrite in-memory values for matching UPNs. Entries that
    ''' are not in the file are kept. It returns Me so callers such as Clear can use the merged
    ''' list.
    ''' </summary>
    Public Function ReLoad() As TokenCache
        Dim cdata As Byte() = Nothing
        Using mutex As New MutexThis("Ellerix.ModernAuth.TokenCache")
            If IO.File.Exists(_cacheLocation) Then cdata = IO.File.ReadAllBytes(_cacheLocation)
        End Using
        If cdata IsNot Nothing Then
            Using m As New IO.MemoryStream(Compression.SevenZipHelper.Decompress(cdata))
                Dim sr As New IO.BinaryReader(m)
                If New Guid(sr.ReadString()) = New Guid(CacheV1) Then
                    For i As Integer = 1 To sr.ReadInt32
                        Dim UPN As String = sr.ReadString
                        Dim OID As String = sr.ReadString
                        Dim TID As String = sr.ReadString
                        Dim AccessToken As String = sr.ReadString
                        Dim RefreshToken As String = sr.ReadString
                        Dim ExpireDate As New Date(sr.ReadInt64)
                        Dim nToken As New Token(UPN, OID, TID, AccessToken, RefreshToken, ExpireDate)
                        Dim tk = Me.FirstOrDefault(Function(t) t.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase))
                        If tk IsNot Nothing Then
                            tk.AccessToken = nToken.AccessToken
                            tk.RefreshToken = nToken.RefreshToken
                            tk.ExpireDateUTC = nToken.ExpireDateUTC
                        Else
                            Me.Add(nToken)
                        End If
                    Next
                End If
            End Using
        End If
        Return Me
    End Function
End Class

<Serializable>
Public Class Token
    ''' <summary>
    ''' Empty strings raise ArgumentNullException just like null ones. The UPN pattern is
    ''' unanchored, so any "x@y" substring anywhere in the value passes. DateCreated is set to local
    ''' Now.
    ''' </summary>
    Sub New(UPN As String, OID As String, TID As String, AccessToken As String, RefreshToken As String, ExpireDateUTC As Date)
        If String.IsNullOrEmpty(UPN) Then Throw New ArgumentNullException(NameOf(UPN), $"The {NameOf(UPN)} parameter cannot be null or empty")
        If String.IsNullOrEmpty(OID) Then Throw New ArgumentNullException(NameOf(OID), $"The {NameOf(OID)} parameter cannot be null or empty")
        If String.IsNullOrEmpty(TID) Then Throw New ArgumentNullException(NameOf(TID), $"The {NameOf(TID)} parameter cannot be null or empty")
        If Not System.Text.RegularExpressions.Regex.IsMatch(UPN, "[^@\s]+@[^@\s]+") Then Throw New ArgumentException($"The {NameOf(UPN)} parameter is not formatted correctly and must be in the username@domain.tld format.  UPN value provided is: {UPN}", NameOf(UPN))
        If String.IsNullOrEmpty(AccessToken) Then Throw New ArgumentNullException(NameOf(AccessToken), $"The {NameOf(AccessToken)} parameter cannot be null or empty")
        If String.IsNullOrEmpty(RefreshToken) Then Throw New ArgumentNullException(NameOf(RefreshToken), $"The {NameOf(RefreshToken)} parameter cannot be null or empty")
        ' Only Date.MinValue is rejected; other past dates are accepted.
        If ExpireDateUTC = Date.MinValue Then Throw New ArgumentException($"The {NameOf(ExpireDateUTC)} parameter cannot be equal to or less than zero", "ExpireDateUTC")
        _upn = UPN
        _oID = OID
        _tID = TID
        _accessToken = AccessToken
        _refreshToken = RefreshToken
        _expireDateUTC = ExpireDateUTC
        _created = Now
    End Sub

    ReadOnly Property IsExpired As Boolean
        Get
            ' The stored expiry is compared with Date.UtcNow, so it is treated as UTC.
            Return Date.UtcNow >= _expireDateUTC
        End Get
    End Property
    ReadOnly Property IsNearlyExpired As Boolean
        Get
            ' True when 15 minutes or fewer remain, and also after expiry. Example: expiry in 10
            ' minutes gives 10 ≤ 15, which is True; an expired token gives a negative value, which
            ' is also True.
            Return (_expireDateUTC.Subtract(Date.UtcNow).TotalMinutes <= 15)
        End Get
    End Property

    Private _upn As String = ""
    Private _accessToken As String = ""
    Private _refreshToken As String = ""
    Private _expireDateUTC As DateTime
    Private _created As DateTime
    Private _tID As String
    Property TID As String
        Get
            Return _tID
        End Get
        Set(value As String)
            _tID = value
        End Set
    End Property
    Private _oID As String
    Property OID As String
        Get
            Return _oID
        End Get
        Set(value As String)
            _oID = value
        End Set
    End Property
    Property UPN() As String
        Get
            Return _upn
        End Get
        Set(ByVal value As String)
            ' Assigning a different value resets DateCreated to local Now. Assigning the same
            ' value leaves it unchanged.
            If _upn <> value Then
                _created = Now
            End If
            _upn = value
        End Set
    End Property
    Property AccessToken() As String
        Get
            Return _accessToken
        End Get
        Set(ByVal value As String)
            If _accessToken <> value Then
                _created = Now
            End If
            _accessToken = value
        End Set
    End Property
    Property RefreshToken() As String
        Get
            Return _refreshToken
        End Get
        Set(ByVal value As String)
            If _refreshToken <> value Then
                _created = Now
            End If
            _refreshToken = value
        End Set
    End Property

    Property DateCreated() As DateTime
        Get
            Return _created
        End Get
        Set(ByVal value As DateTime)
            _created = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike UPN and the token setters, changing the expiry does not update DateCreated.
    ''' </summary>
    Property ExpireDateUTC() As DateTime
        Get
            Return _expireDateUTC
        End Get
        Set(ByVal value As DateTime)
            _expireDateUTC = value
        End Set
    End Property
End Class
