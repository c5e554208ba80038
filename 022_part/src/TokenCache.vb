Imports System.Threading
Imports System.IO
Imports Ellerix.CommonClasses.Compression
Imports Mapi.NET.Utils

''' <summary>A list of tokens where you can add and remove each token to and from the collection.
'''  If you need to change the location of the Token Cache file you can globally set the location by changing</summary>
'''  [SAVED SETTING]: <code>StrSetting("TokenCacheLocation")</code> 
'''<example>Example changing the token cache location to "C:\temp\token.cache" globally for all applications on a computer.
'''<code>
'''   Imports Ellerix.ModernAuth.TokenCache
'''   
'''   Sub Main()
'''      <see cref="Utils.Settings.SetValue">Settings.SetValue</see>("TokenCacheLocation","C:\temp\token.cache")
'''   End Sub
'''   
'''</code></example>
<Serializable()> Public Class TokenCache
    Inherits List(Of Token)
    ''' <summary>
    ''' The location the Token Cache file in will be saved to and loaded from.  This uses the local users local app data as the default location: <code>Environment.SpecialFolder.LocalApplicationData</code> the Location of the fully pathed and named Token Cache:<code> file path.cache</code>
    ''' </summary>
    ''' <remarks>[SAVED SETTING]: <code>StrSetting("TokenCacheLocation")</code></remarks>
    Private Shared _cacheLocation As String = Utils.Settings.GetValue(Of String)("TokenCacheLocation", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "token.cache"))

    ''' <summary>
    ''' Written as the first string of every cache file. A file whose first string parses to any
    ''' other GUID loads as an empty cache, and one that is not a GUID at all makes the Guid
    ''' constructor throw.
    ''' </summary>
    Private Const CacheV1 As String = "C4A0B41A-C4FE-45BD-8AD1-3D5CC6F0832F"

    ''' <summary>UPNs removed from this list since the last save; they are not merged back from disk.</summary>
    Private ReadOnly _removedUPNs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Loads the shared file into this list. Decompression and read errors are not caught and reach
    ''' the caller.
    ''' </summary>
    Sub New()
        'load token cache file here
        Dim fileBytes As Byte() = Nothing
        ' With no file yet, the cache starts empty.
        Using New MutexThis("Ellerix.ModernAuth.TokenCache")
            If File.Exists(_cacheLocation) Then
                fileBytes = File.ReadAllBytes(_cacheLocation)
            End If
        End Using

        'If Cache is not empty unpack it
        If fileBytes IsNot Nothing Then
            'load memory stream
            Using ms As New MemoryStream(SevenZipHelper.Decompress(fileBytes))
                'load binary reader
                Dim br As New BinaryReader(ms)

                'read file Version
                Dim v As New Guid(br.ReadString)

                'If version matches...
                If v = New Guid(CacheV1) Then
                    ' Fields are read in the order Save writes them: UPN, OID, TID, AuthToken,
                    ' RefreshToken, then expiry ticks. A count of zero or less reads nothing.
                    Dim TokenCount As Integer = br.ReadInt32
                    For i = 1 To TokenCount
                        Dim UPN As String = br.ReadString
                        Dim OID As String = br.ReadString
                        Dim TID As String = br.ReadString
                        Dim AuthToken As String = br.ReadString
                        Dim RefreshToken As String = br.ReadString
                        Dim ExpireDateUTC As New DateTime(br.ReadInt64)
                        ' AddUpdateToken merges records that share a UPN regardless of case, and
                        ' the later record's tokens win. It also calls Save once per record, so
                        ' loading N tokens rewrites the file N times.
                        AddUpdateToken(UPN, OID, TID, AuthToken, RefreshToken, ExpireDateUTC)
                    Next
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Clears all tokens in the TokenCache collection, and deletes the serialized data on the disk.
    ''' </summary>
    Public Shadows Sub Clear()
        ' Save then writes a file holding only the version string and a count of zero, which later
        ' loads as an empty cache.
        ReLoad()
        For Each t As Token In Me
            _removedUPNs.Add(t.UPN)
        Next
        MyBase.Clear()
        Save()
    End Sub

    ''' <summary>
    ''' Adds or updates a token in the token cache collection
    ''' </summary>
    ''' <param name="token">Your new token object to be cache and saved</param>
    ''' <returns>Returns the new token added to the collection and cache</returns>
    Public Function AddUpdateToken(ByVal token As Token) As Token
        Return AddUpdateToken(token.UPN, token.OID, token.TID, token.AuthToken, token.RefreshToken, token.ExpireDateUTC)
    End Function


    ''' <summary>
    ''' Adds or updates a token in the token cache collection
    ''' </summary>
    ''' <param name="UPN">User Principle Name of the token.  This needs to be in a username@domain.com format.</param>
    ''' <param name="OID">The unique object identifier (OID) for the user across applications in Azure.</param>
    ''' <param name="TID">The UUID of the Azure tenant (Tenant ID) that this token came from.</param>
    ''' <param name="AuthToken">The access or auth token.</param>
    ''' <param name="RefreshToken">The refresh token used to get a new access token</param>
    ''' <param name="ExpireDateUTC">The date the refresh token expires in UTC</param>
    ''' <returns>Returns the new token added to the collection and cache</returns>
    Public Function AddUpdateToken(ByVal UPN As String, ByVal OID As String, ByVal TID As String, AuthToken As String, RefreshToken As String, ExpireDateUTC As Date) As Token

        'Add token to collection
        Dim newToken As New Token(UPN, OID, TID, AuthToken, RefreshToken, ExpireDateUTC)

        ' UPN is the key, compared ordinally and ignoring case, so the list keeps at most one
        ' entry per user.
        Dim currentToken = (From t As Token In Me Where t.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase)).FirstOrDefault

        'Update
        If currentToken IsNot Nothing Then
            ' Only these three fields change on update. The stored OID, TID and UPN casing keep
            ' their first values, and each setter resets DateCreated only when its value actually
            ' changes.
            currentToken.AuthToken = newToken.AuthToken
            currentToken.RefreshToken = newToken.RefreshToken
            currentToken.ExpireDateUTC = newToken.ExpireDateUTC
        Else 'New
            Me.Add(newToken)
        End If

        ' Every add or update rewrites the whole file.
        Save()
        ' On update this is the new object, not the instance held in the list, so later changes to
        ' it do not reach the cache.
        Return newToken
    End Function

    ''' <summary>
    ''' Returns the Current cached token for the specified Username
    ''' </summary>
    ''' <param name="UPN">UPN of the token in the cache</param>
    ''' <returns>Returns the token object or nothing</returns>
    Public ReadOnly Property Token(ByVal UPN As String) As Token
        Get
            ' A hit is returned without touching the disk. Only a miss reloads, which picks up
            ' users another process saved since this list was loaded.
            Dim tokenMatch As Token = (From t As Token In Me Where t.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
            If tokenMatch Is Nothing Then
                'Re-Load collection from disk
                ReLoad()

                'Try again to see if this user has become valid in the last few seconds in the cache
                Return (From t As Token In Me Where t.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
            Else
                Return tokenMatch
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns a Token UPN for a specified Refresh Token
    ''' </summary>
    ''' <param name="refresh">The cached refresh token</param>
    ''' <returns>User Principle Name (UPN) for the specified refresh token or nothing</returns>
    Public Function GetUPNForRefreshToken(ByVal refresh As String) As String

        ' Returns the first entry whose refresh token is equal, or Nothing.
        Dim tokenMatch As Token = (From t As Token In Me Where t.RefreshToken = refresh).FirstOrDefault
        If tokenMatch IsNot Nothing Then
            Return tokenMatch.UPN
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Removes a specific token cache by its UPN
    ''' </summary>
    ''' <param name="UPN">UPN of the cache to be removed</param>
    ''' <returns>Returns true if the UPN is removed successfully.  False if the UPN was not found and unable to be removed.</returns>
    Public Function RemoveToken(ByVal UPN As String) As Boolean
        Dim currentToken = (From v As Token In Me Where v.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase)).FirstOrDefault
        If currentToken IsNot Nothing Then
            ' Finally makes the save run even if Remove throws. A UPN that is not found saves
            ' nothing.
            _removedUPNs.Add(currentToken.UPN)
            Try
                Return Remove(currentToken)
            Finally
                Save()
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Saves the current TokenCache to a serialized file for persistence across application launches.
    ''' </summary>
    Public Sub Save()
        'Single thread this to avoid random save collisions
        Using New MutexThis("Ellerix.ModernAuth.TokenCache")

            MergeFromDisk()

            'load memory stream
            Using ms As New MemoryStream

                'load binary writer
                Dim bw As New BinaryWriter(ms)

                'write file Version
                bw.Write(CacheV1)
                'write token count
                bw.Write(Me.Count)
                'write token data
                For Each token As Token In Me
                    ' This order must stay in step with the readers in New and ReLoad.
                    ' BinaryWriter length-prefixes each string.
                    bw.Write(token.UPN)
                    bw.Write(token.OID)
                    bw.Write(token.TID)
                    bw.Write(token.AuthToken)
                    bw.Write(token.RefreshToken)
                    ' Only ticks are stored, so a loaded expiry comes back with
                    ' DateTimeKind.Unspecified.
                    bw.Write(token.ExpireDateUTC.Ticks)
                Next

                ' The file is replaced with this instance's list, into which tokens on disk for
                ' users not in the list and not removed here were merged first.
                File.WriteAllBytes(_cacheLocation, SevenZipHelper.Compress(ms.ToArray))
                _removedUPNs.Clear()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Adds tokens found on disk whose UPN is neither in this list nor removed since the last save.
    ''' </summary>
    Private Sub MergeFromDisk()
        If Not File.Exists(_cacheLocation) Then Return
        Using ms As New MemoryStream(SevenZipHelper.Decompress(File.ReadAllBytes(_cacheLocation)))
            Dim br As New BinaryReader(ms)
            If New Guid(br.ReadString) <> New Guid(CacheV1) Then Return
            Dim TokenCount As Integer = br.ReadInt32
            For i = 1 To TokenCount
                Dim UPN As String = br.ReadString
                Dim OID As String = br.ReadString
                Dim TID As String = br.ReadString
                Dim AuthToken As String = br.ReadString
                Dim RefreshToken As String = br.ReadString
                Dim ExpireDateUTC As New DateTime(br.ReadInt64)
                If Not _removedUPNs.Contains(UPN) AndAlso Not Me.Any(Function(t) t.UPN.Equals(UPN, StringComparison.OrdinalIgnoreCase)) Then
                    Me.Add(New Token(UPN, OID, TID, AuthToken, RefreshToken, ExpireDateUTC))
                End If
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Reloads the token cache from disk and adds any additional tokens found
    ''' for the use case where multiple applications are updating the token cache
    ''' independent from each other.  Same Token is always replaced with the 
    ''' lastest from disk.
    ''' </summary>
    Function ReLoad() As TokenCache

        'load token cache file here
        Dim fileBytes As Byte() = Nothing
        ' This merges rather than replaces: entries that exist only in memory are kept, and
        ' matching UPNs take their values from disk.
        Using New MutexThis("Ellerix.ModernAuth.TokenCache")
            If IO.File.Exists(_cacheLocation) Then
                fileBytes = IO.File.ReadAllBytes(_cacheLocation)
            End If
        End Using

        'If Cache is not empty unpack it
        If fileBytes IsNot Nothing Then
            'load memory stream
            Using ms As New MemoryStream(SevenZipHelper.Decompress(fileBytes))
                'load binary reader
                Dim br As New BinaryReader(ms)

                'read file Version
                Dim v As New Guid(br.ReadString)

                'If version matches...
                If v = New Guid(CacheV1) Then
                    Dim TokenCount As Integer = br.ReadInt32

                    For i = 1 To TokenCount
                        ' The UPN is read into its own slot first. The remaining ReadString calls
                        ' then run left to right as arguments, matching the written order.
                        With New With {Key .UPN = br.ReadString}

                            ' The Token constructor rejects empty fields, so a bad record throws
                            ' here with the earlier records already merged.
                            Dim token As New Token(.UPN, br.ReadString, br.ReadString, br.ReadString, br.ReadString, New DateTime(br.ReadInt64))

                            'Fist try to add new token if it dose not already exist
                            Dim currentToken = (From t As Token In Me Where t.UPN.Equals(.UPN, StringComparison.OrdinalIgnoreCase)).FirstOrDefault

                            'Update
                            If currentToken IsNot Nothing Then
                                ' Unlike AddUpdateToken, nothing is saved here.
                                currentToken.AuthToken = token.AuthToken
                                currentToken.RefreshToken = token.RefreshToken
                                currentToken.ExpireDateUTC = token.ExpireDateUTC
                            Else 'New
                                Me.Add(token)
                            End If
                        End With
                    Next
                End If
            End Using
        End If

        Return Me
    End Function

    ''' <summary>
    ''' Cross-process lock on a named system mutex, taken in the constructor and released in
    ''' Dispose. Dispose must run on the thread that waited, because ReleaseMutex throws for any
    ''' other thread, and that exception is swallowed.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable

        Private disposedValue As Boolean = False        ' To detect redundant calls

        Private m As Mutex

#Region "IDisposable Support"

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Makes a second Dispose a no-op, so the mutex is released at most once.
            If Not Me.disposedValue Then
                If disposing Then

                    If m IsNot Nothing Then
                        Try
                            m.ReleaseMutex()
                        Catch
                        End Try
                        m.Dispose()
                    End If

                End If
            End If
            Me.disposedValue = True
        End Sub

#End Region

        Sub New(Name As String)

            ' An AbandonedMutexException from WaitOne still gives this thread ownership, so it is
            ' caught and the lock is treated as held.
            Try

                'Make sure the Mutex name is always a valid file name so all OS's will work...
                For Each c As Char In IO.Path.GetInvalidFileNameChars()
                    ' The name Save uses contains none of these characters and passes through
                    ' unchanged. A name such as "a/b" would become "a_b".
                    Name = Name.Replace(c, "_")
                Next

                ' Created unowned so that every caller, including the creator, goes through the
                ' WaitOne below.
                m = New Mutex(False, Name)
                If m IsNot Nothing Then
                    ' Waits with no timeout until the current holder releases.
                    m.WaitOne()
                End If

            Catch ex As AbandonedMutexException
            End Try

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

End Class

''' <summary>
''' Represents a particular token in the cache.  The implementation of the cache is not
''' exposed to the user except where the token is serialized
''' </summary>
<Serializable()> Public Class Token

    Private _upn As String = ""
    Private _authToken As String = ""
    Private _refreshToken As String = ""
    Private _expireDateUTC As Date
    Private _created As Date
    Private _tID As String
    Private _oID As String

    ''' <summary>
    ''' Creates a new cache token item object
    ''' </summary>
    ''' <param name="UPN">User Principle Name of the token.  This needs to be in a username@domain.com format.</param>
    ''' <param name="OID">The unique object identifier (OID) for the user across applications in Azure.</param>
    ''' <param name="TID">The UUID of the Azure tenant (Tenant ID) that this token came from.</param>
    ''' <param name="AuthToken">The access or auth token.</param>
    ''' <param name="RefreshToken">The refresh token used to get a new access token</param>
    ''' <param name="ExpireDateUTC">The date the refresh token expires in UTC</param>
    ''' <remarks>Multiple refresh tokens can be used simultaneously and each refresh will return a different access/auth token with the same refresh token data.<br>
    ''' This allows you to have different access/auth tokens for speccific apps accessing the same user account.</br></remarks>
    Public Sub New(ByVal UPN As String, ByVal OID As String, ByVal TID As String, ByVal AuthToken As String, ByVal RefreshToken As String, ByVal ExpireDateUTC As Date)
        ' These null checks come before the regex because Regex.IsMatch throws on Nothing.
        If String.IsNullOrEmpty(UPN) Then Throw New ArgumentNullException(NameOf(UPN), $"The {NameOf(UPN)} parameter cannot be null or empty")
        If String.IsNullOrEmpty(OID) Then Throw New ArgumentNullException(NameOf(OID), $"The {NameOf(OID)} parameter cannot be null or empty")
        If String.IsNullOrEmpty(TID) Then Throw New ArgumentNullException(NameOf(TID), $"The {NameOf(TID)} parameter cannot be null or empty")
        ' The pattern is not anchored, so any value containing a space-free run, an @ and another
        ' space-free run passes. For example, "x y@z" is accepted.
        If System.Text.RegularExpressions.Regex.IsMatch(UPN, "[^@\s]+@[^@\s]+") = False Then Throw New ArgumentException($"The {NameOf(UPN)} parameter is not formatted correctly and must be in the username@domain.tld format.  UPN value provided is: {UPN}", NameOf(UPN))
        If String.IsNullOrEmpty(AuthToken) Then Throw New ArgumentNullException(NameOf(AuthToken), $"The {NameOf(AuthToken)} parameter cannot be null or empty")
        If String.IsNullOrEmpty(RefreshToken) Then Throw New ArgumentNullException(NameOf(RefreshToken), $"The {NameOf(RefreshToken)} parameter cannot be null or empty")

        ' Only the default Date (zero ticks) is rejected. Any other value, including one already
        ' in the past, is accepted.
        If ExpireDateUTC = Nothing Then Throw New ArgumentException($"The {NameOf(ExpireDateUTC)} parameter cannot be equal to or less than zero", NameOf(ExpireDateUTC))

        _upn = UPN
        _oID = OID
        _tID = TID
        _authToken = AuthToken
        _refreshToken = RefreshToken
        _expireDateUTC = ExpireDateUTC
        ' Local time, while the expiry is kept in UTC.
        _created = Now
    End Sub


    ''' <summary>If the refresh token is expiredd</summary>
    Public ReadOnly Property IsExpired As Boolean
        Get
            ' True from the exact expiry instant onward.
            Return Date.UtcNow >= _expireDateUTC
        End Get
    End Property

    ''' <summary>If the token has less than 15 minutes of life left</summary>
    Public ReadOnly Property IsNearlyExpired As Boolean
        Get
            ' Example: an expiry of 10:00 UTC with now at 09:46 UTC gives 14 minutes, so this is
            ' true. A past expiry gives a negative value and is also true.
            Return _expireDateUTC.Subtract(DateTime.UtcNow).TotalMinutes <= 15
        End Get
    End Property

    ''' <summary>The globally unique Tenant identifier (TID) that the this token is authenticated by and allowed to access</summary>
    Public Property TID As String
        Get
            Return _tID
        End Get
        Set(value As String)
            _tID = value
        End Set
    End Property

    ''' <summary>The globally unique Object identifer (OID) that identifies the token user in Azure across applications</summary>
    Public Property OID As String
        Get
            Return _oID
        End Get
        Set(value As String)
            _oID = value
        End Set
    End Property

    ''' <summary>The User Principal Name / Username.  Formatted as username@domain.com/org</summary>
    Public Property UPN As String
        Get
            Return _upn
        End Get
        Set(value As String)
            ' Nothing and "" count as equal, so setting an empty UPN to Nothing keeps DateCreated.
            ' These setters skip the constructor's checks.
            If If(_upn, "") <> If(value, "") Then
                _created = Now
            End If
            _upn = value
        End Set
    End Property

    ''' <summary>The Auth token.</summary>
    Public Property AuthToken As String
        Get
            Return _authToken
        End Get
        Set(value As String)
            ' DateCreated moves only when the token text really changes, so writing the same value
            ' again keeps it.
            If If(_authToken, "") <> If(value, "") Then
                _created = Now
            End If
            _authToken = value
        End Set
    End Property

    ''' <summary>The Refresh token that can be used to refresh the authorization token, <see cref="AuthToken"/>, after it has expired.
    ''' Multiple refresh tokens can be used simultaneously and each refresh will return a different access/auth token with the same refresh token data.<br>
    ''' This allows you to have different access/auth tokens for speccific apps accessing the same user account.</br></summary>
    Public Property RefreshToken As String
        Get
            Return _refreshToken
        End Get
        Set(value As String)
            If If(_refreshToken, "") <> If(value, "") Then
                _created = Now
            End If
            _refreshToken = value
        End Set
    End Property

    ''' <summary>The Date the token was created in local time. This is also last date and time thit this token was refreshed</summary>
    Public Property DateCreated As Date
        Get
            Return _created
        End Get
        Set(value As Date)
            _created = value
        End Set
    End Property

    ''' <summary>The Expire Date the Auth/Access token in UTC Time.</summary>
    Public Property ExpireDateUTC As Date
        Get
            Return _expireDateUTC
        End Get
        Set(value As Date)
            ' Changing the expiry does not touch DateCreated.
            _expireDateUTC = value
        End Set
    End Property

End Class
