' Reads a mailbox directory object's MSExchMailboxSecurityDescriptor and turns its explicit access
' entries into a list of MailboxAccessControlEntry values for migration. All the work happens in
' the RightsMigration constructor. It stores the optional second domain, then CollectRights walks
' the discretionary ACL and skips inherited and SELF entries. For each remaining entry it copies
' the raw fields and can resolve the trustee through WinNT lookups, first with the given
' credentials and then with the second domain's. The result is exposed through SourceRights,
' MailboxAccessControlEntry adds derived views of the trustee name and inheritance flags, and
' Dispose empties the list.
Imports System
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Security.Principal

''' <summary>
''' Plain holder for one access entry: the raw ACE values copied by CollectRights, plus the
''' directory details that are filled in only when the trustee is resolved.
''' </summary>
Public Class MailboxAccessControlEntry
    Public Trustee As String = String.Empty 'prop AceTrustee
    Public AccessMask As Integer = 0 'prop AceMask
    Public AceFlags As Integer = 0 'prop AceFlags
    Public flags As Integer = 0 'prop Flags
    ''' <summary>
    ''' Set only by ResolveUsers; it stays False when resolution was not requested or every lookup
    ''' failed.
    ''' </summary>
    Public IsResolved As Boolean = False
    ''' <summary>
    ''' ObjectClass, Description, Name and AdsPath are filled by a successful lookup; FullName is
    ''' filled only when the class is user.
    ''' </summary>
    Public ObjectClass As String = String.Empty
    Public Description As String = String.Empty
    Public FullName As String = String.Empty
    Public Name As String = String.Empty
    Public AdsPath As String = String.Empty
    ''' <summary>
    ''' Receives the ACE's ObjectType exactly as read; it stays Nothing until CollectRights sets it.
    ''' </summary>
    Public ACEObjectTyoe As String = Nothing
    Public AceType As Integer = 0
    Public ReadOnly Property SamAccountName As String
        Get
            If Not Trustee = String.Empty Then
                Try
                    Return Trustee.Split("\"c)(1).Trim
                Catch _exc As Exception
                    Return String.Empty
                End Try
            Else
                Return String.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Takes the part before the first backslash. Unlike SamAccountName, a trustee with no
    ''' backslash comes back whole and trimmed, since index 0 always exists.
    ''' </summary>
    Public ReadOnly Property Domain As String
        Get
            If Not Trustee = String.Empty Then
                Try
                    Return Trustee.Split("\"c)(0).Trim
                Catch _exc As Exception
                    Return String.Empty
                End Try
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public ReadOnly Property AccessDenied As Boolean
        Get
            ' Plain deny (1) and object-specific deny (6) entries count as deny entries.
            Return (AceType = 1 OrElse AceType = 6)
        End Get
    End Property
    ''' <summary>
    ''' Clears the 16 bit first, so an inherited entry maps like its non-inherited twin. For
    ''' example, 18 becomes 2 and gives All, and 26 becomes 10 and gives Descendents. Any value not
    ''' listed also yields All.
    ''' </summary>
    Public ReadOnly Property InheritanceTypeForEx2007 As System.DirectoryServices.ActiveDirectorySecurityInheritance
        Get
            Select Case AceFlags And Not 16
                Case 0, 1, 9
                    Return DirectoryServices.ActiveDirectorySecurityInheritance.None

                Case 2, 3
                    Return DirectoryServices.ActiveDirectorySecurityInheritance.All
                Case 6
                    Return DirectoryServices.ActiveDirectorySecurityInheritance.SelfAndChildren
                Case 10, 11
                    Return DirectoryServices.ActiveDirectorySecurityInheritance.Descendents
                Case 14
                    Return DirectoryServices.ActiveDirectorySecurityInheritance.Children
                Case Else
                    Return DirectoryServices.ActiveDirectorySecurityInheritance.All
            End Select

        End Get
    End Property
End Class

''' <summary>
''' The rights list is built once, inside the constructor; construction throws if the object or its
''' security descriptor cannot be read.
''' </summary>
Public Class RightsMigration
    Implements IDisposable

    Private _SourceRights As List(Of MailboxAccessControlEntry)
    ''' <summary>
    ''' Returns the same list instance the class holds, so changes made by a caller are what Dispose
    ''' later clears.
    ''' </summary>
    Public Property SourceRights As List(Of MailboxAccessControlEntry)
        Get
            Return _SourceRights
        End Get
        Set(value As List(Of MailboxAccessControlEntry))
            _SourceRights = value
        End Set
    End Property
    ''' <summary>
    ''' Second domain and credential set, tried only for trustees that the first lookup left
    ''' unresolved.
    ''' </summary>
    Private _AdditionalDomainForResolve As TORRADORCommon.DomainObjects.EllerixDomainController = Nothing
    Public Sub New(SourceObject As DirectoryServices.DirectoryEntry,
                   UserName As String,
                   Password As String,
                   Domain As String,
                   Optional ResolveUsers As Boolean = False,
                   Optional AdditionalDomainInfoForResolve As TORRADORCommon.DomainObjects.EllerixDomainController = Nothing)

        If AdditionalDomainInfoForResolve IsNot Nothing Then
            _AdditionalDomainForResolve = AdditionalDomainInfoForResolve
        End If

        ' Must run after the assignment above, because CollectRights reads
        ' _AdditionalDomainForResolve while it walks the entries.
        CollectRights(SourceObject, ResolveUsers, UserName, Password, Domain)
    End Sub

    Private Sub ResolveUsers(ByRef Trustee As MailboxAccessControlEntry,
                             Domain As String,
                             username As String,
                             password As String)

        Dim trusteeObject As Object = Nothing
        ' The explicit credentials are used when the first lookup returns Nothing or throws; a
        ' throw from the credentialed lookup ends resolution at once.
        Try
            Try
                trusteeObject = GetObject("WinNT://" + Trustee.Trustee.Replace("\", "/"))
            Catch firstExc As System.Exception
                trusteeObject = Nothing
            End Try
            If trusteeObject Is Nothing Then
                trusteeObject = GetObject("WinNT:").OpenDSObject("WinNT://" + Trustee.Trustee.Replace("\", "/"), Domain + "\" + username, password, 0)
            End If
        Catch ex As System.Exception
            Trustee.IsResolved = False
            Exit Sub
        End Try

        Try
            Trustee.ObjectClass = trusteeObject.Class
            Trustee.Description = trusteeObject.Description
            If Trustee.ObjectClass.Equals("user", StringComparison.InvariantCultureIgnoreCase) Then
                Trustee.FullName = trusteeObject.FullName
            End If
            Trustee.Name = trusteeObject.Name
            Trustee.AdsPath = trusteeObject.adspath
            Trustee.IsResolved = True

        Catch exc As System.Exception
            Trustee.IsResolved = False
        End Try
    End Sub

    ''' <summary>
    ''' Requires a non-null object that carries MSExchMailboxSecurityDescriptor, and each missing
    ''' piece throws with its own message. The property is fetched twice: once to test that it is
    ''' present, and once to cast it to the ADSI descriptor interface.
    ''' </summary>
    Private Sub CollectRights(DirObject As DirectoryServices.DirectoryEntry, Resolve As Boolean, UserName As String, Password As String, Domain As String)


        If DirObject IsNot Nothing Then
            If TORRADORCommon.EllerixADHelperClass.GetProp(DirObject, "MSExchMailboxSecurityDescriptor", False) IsNot Nothing Then
                Dim securityDescriptor As ActiveDs.IADsSecurityDescriptor = Nothing
                Try
                    securityDescriptor =
                    CType(TORRADORCommon.EllerixADHelperClass.GetProp(DirObject, "MSExchMailboxSecurityDescriptor", False), ActiveDs.IADsSecurityDescriptor)
                Catch exc As Exception

                    Throw exc

                End Try

                If securityDescriptor IsNot Nothing Then
                    Try
                        Dim acl As ActiveDs.IADsAccessControlList = CType(securityDescriptor.DiscretionaryAcl, ActiveDs.IADsAccessControlList)
                        Dim ace As ActiveDs.IADsAccessControlEntry = Nothing

                        ' A fresh list is created only once the ACL is available, so a failure
                        ' before this point leaves the field unset.
                        Me._SourceRights = New List(Of MailboxAccessControlEntry)

                        For Each ace In acl
                            'migrate only entry whitch are not inherited (Inherited entries are created automatically in w2k3 active directory)
                            'and also migrate only rightsentry which are not selfentries for remove permissions enherited from the mailbox permissions itself
                            If (ace.AceFlags And 16) <> 16 AndAlso
                               ace.Trustee <> "NT AUTHORITY\SELF" Then
                                Dim ResolvedTrustee As New MailboxAccessControlEntry
                                ResolvedTrustee.Trustee = ace.Trustee
                                ResolvedTrustee.AccessMask = ace.AccessMask
                                ResolvedTrustee.AceFlags = ace.AceFlags
                                ResolvedTrustee.flags = ace.Flags
                                ResolvedTrustee.ACEObjectTyoe = ace.ObjectType
                                ResolvedTrustee.AceType = ace.AceType
                                ' Entries are added whether or not they resolve, so callers must
                                ' check IsResolved before trusting the directory fields.
                                If Resolve Then
                                    ResolveUsers(ResolvedTrustee, Domain, UserName, Password)

                                    If _AdditionalDomainForResolve IsNot Nothing Then
                                        If Not ResolvedTrustee.IsResolved Then
                                            ' The fallback lookup through the second domain
                                            ' overwrites IsResolved, so the entry reflects the
                                            ' outcome of this second attempt.
                                            ResolveUsers(ResolvedTrustee, _AdditionalDomainForResolve.Domain, _AdditionalDomainForResolve.UserName, _AdditionalDomainForResolve.Password)
                                        End If
                                    End If

                                End If
                                Me._SourceRights.Add(ResolvedTrustee)
                            End If
                        Next

                    Catch exc As Exception
                        Throw exc
                    End Try
                Else
                    Throw New Exception("Could not read the MSExchMailboxSecurityDescriptor")
                End If
            Else
                Throw New Exception("The diectory object does not contain a MSExchMailboxSecurityDescriptor")
            End If
        Else
            Throw New Exception("The directory object is nothing or is not valid")
        End If

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' A second Dispose skips the Clear because disposedValue is already True; the list object
        ' stays referenced, just empty.
        If Not Me.disposedValue Then
            If disposing Then
                Me._SourceRights.Clear()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
