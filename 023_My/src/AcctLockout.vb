' Finds the domain's primary domain controller, binds to one user account on it, and reads or
' clears that account's lockout flag. The constructor runs InitUser, which asks GetDomainPDC for
' the controller name and throws if none is found. It then binds a late-bound WinNT user object
' that UnlockAccount and CheckaccountLocked both reuse. Both methods act only after a successful
' bind. Dispose releases that COM object, so the instance should be disposed once monitoring ends.
Imports System.DirectoryServices

Public Class AcctLockout
    Implements IDisposable


    ''' <summary>
    ''' Set True only after the WinNT bind in InitUser succeeds; it gates every later directory
    ''' call.
    ''' </summary>
    Private _IsInitialized As Boolean = False
    ''' <summary>
    ''' Late-bound ADSI user object, so members such as getinfo and isaccountlocked are resolved at
    ''' run time.
    ''' </summary>
    Private _AdsUserObject As Object = Nothing
    Private _IsAccountLocked As Boolean = False
    Private _Account As String = String.Empty
    Private _DomainPDC As String = String.Empty
    Private disposedValue As Boolean = False ' To detect redundant calls

    Sub New(ByVal UserName As String, ByVal Domain As String, ByVal password As String)
        InitUser(UserName, Domain, password)
    End Sub


    Public ReadOnly Property DomainPDC() As String
        Get
            Return _DomainPDC
        End Get
    End Property

    Public ReadOnly Property MonitoredUser() As String
        Get
            Return _Account
        End Get
    End Property


    ''' <summary>
    ''' Each read goes back to the directory through CheckaccountLocked rather than returning the
    ''' cached field.
    ''' </summary>
    Public ReadOnly Property ISAccountLocked() As Boolean
        Get
            Return CheckaccountLocked()
        End Get
    End Property

    Public ReadOnly Property IsInitialized() As Boolean
        Get
            Return _IsInitialized
        End Get
    End Property

    ''' <summary>
    ''' Returns True only after the change is committed; on failure, or when never initialized, it
    ''' returns False.
    ''' </summary>
    Public Function UnlockAccount() As Boolean
        If _IsInitialized AndAlso (Not _AdsUserObject Is Nothing) Then
            Try
                _AdsUserObject.isaccountlocked = False
                ' Without setinfo the assignment only changes the local property cache and the
                ' account stays locked.
                _AdsUserObject.setinfo()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function

    Private Sub InitUser(ByVal UserName As String, ByVal Domain As String, ByVal password As String)
        Dim ado As Object = Nothing

        _DomainPDC = GetDomainPDC(UserName, Domain, password)
        ' An empty name ends construction here, so callers never hold an instance without a
        ' controller name.
        If (_DomainPDC = String.Empty) Then
            Throw New NotSupportedException("Could not locate the PDC for this domain. Please check DNS, WINS, and permissions.")
        End If
        Try
            If _DomainPDC <> String.Empty Then
                ' Binds to the user on the controller found above with the caller's own
                ' credentials, so those credentials must be allowed to read and unlock accounts
                ' there.
                ado = GetObject("WinNT:").OpenDSObject("WinNT://" & _DomainPDC & "/" & UserName, Domain & "\" & UserName, password, &H0)
                _IsInitialized = True
                _AdsUserObject = ado
                _Account = Domain & "\" & UserName
                ' Primes _IsAccountLocked with the state at construction time.
                CheckaccountLocked()
            Else
                _IsInitialized = False
            End If
        Catch ex As Exception
            _IsInitialized = False
            Throw ex
        End Try
    End Sub


    Private Function GetDomainPDC(ByVal Username As String, ByVal Domain As String, ByVal Password As String) As String
        Dim DirEntry As DirectoryEntry = Nothing
        Dim PDC As String = String.Empty
        Dim PDC_NAME As String = String.Empty
        Try
            DirEntry = New DirectoryEntry("LDAP://" & Domain & "/RootDSE", Domain & "\" & Username, Password)
            ' The default naming context is the domain's root DN, used below as the first LDAP
            ' bind target.
            PDC = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(DirEntry, "DefaultNamingContext", vbCr)
            DirEntry.Close()
        Catch ex As Exception
            If DirEntry IsNot Nothing Then DirEntry.Close()
        End Try
        Try
            ' If RootDSE gave nothing, the first DNS address of the domain name becomes the bind
            ' target instead.
            If PDC = String.Empty Then PDC = Net.Dns.GetHostEntry(Domain).AddressList(0).ToString
        Catch ex As Exception
        End Try
        If PDC = String.Empty Then
            ' As a last resort, the logon server is used, but only when the requested domain is
            ' the current user's domain.
            If (Environ("userdomain").Equals(Domain, StringComparison.OrdinalIgnoreCase)) Then
                Return Environ("logonserver").TrimStart("\"c)
            Else
                Return String.Empty
            End If
        Else
            Try
                DirEntry = New DirectoryEntry("LDAP://" & PDC, Domain & "\" & Username, Password)
                ' Reading NativeGuid forces the lazy bind, so a bad path or bad credentials fail
                ' inside this Try.
                Dim FullPath = DirEntry.NativeGuid ' DO NOT REMOVE THIS LINE
                ' On the domain head, fSMORoleOwner holds the DN of the role holder's NTDS
                ' Settings object.
                Dim FSMO As String = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(DirEntry, "fSMORoleOwner", vbCr)
                DirEntry.Close()
                DirEntry = New DirectoryEntry("LDAP://" & FSMO, Domain & "\" & Username, Password)
                Dim FullPath2 = DirEntry.NativeGuid ' DO NOT REMOVE THIS LINE
                ' The parent of NTDS Settings is the server object, which carries the controller's
                ' DNS host name.
                Using ParentEntry As DirectoryEntry = DirEntry.Parent
                    PDC_NAME = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(ParentEntry, "dNSHostName", vbCr)
                End Using
                Try
                    DirEntry.Close()
                Catch sx As Exception
                End Try
                Return PDC_NAME
            Catch ex As Exception
                If DirEntry IsNot Nothing Then DirEntry.Close()
                Return String.Empty
            End Try
        End If

    End Function


    Private Function CheckaccountLocked() As Boolean
        If _IsInitialized AndAlso (Not _AdsUserObject Is Nothing) Then
            Try
                ' getinfo reloads the property cache, so repeated checks see lockouts that
                ' happened after binding.
                _AdsUserObject.getinfo()
                _IsAccountLocked = _AdsUserObject.isaccountlocked
                Return _IsAccountLocked
            Catch ex As Exception
                ' A failed read is reported as locked, so callers treat an unreadable account as
                ' unavailable.
                _IsAccountLocked = True
                Return _IsAccountLocked

            End Try
        End If
    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    ' Released only on an explicit Dispose; the finalizer path leaves the COM
                    ' object alone.
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(_AdsUserObject)
                Catch ex As Exception
                End Try
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
