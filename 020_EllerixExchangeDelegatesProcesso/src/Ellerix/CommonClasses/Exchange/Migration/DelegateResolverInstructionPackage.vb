' Carries directory, domain and mailbox credentials as one serializable package that can travel as
' a Base64 string. Each constructor fills a different subset of fields and sets the Office 365
' flags that tell readers which subset applies. GetInstructionString and GetInstructionPackage are
' inverses built on BinaryFormatter. The nested binder limits reading back to this class's own
' type name.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Ellerix.CommonClasses.Exchange.Migration
<Serializable()> _
Public Class DelegateResolverInstructionPackage
    'MAPI Login credentials
    Public Sub New(ByVal rootDirectoryEntryPath As String, ByVal authDomainName As String, ByVal authUsername As String, ByVal authPassword As String, ByVal MapiAccountName As String, ByVal MapiPassword As String)
        Me.New(rootDirectoryEntryPath, authDomainName, authUsername, authPassword)
        _mAPIAccount = MapiAccountName
        _mAPIPassword = MapiPassword
    End Sub

    Public Sub New(ByVal rootDirectoryEntryPath As String, ByVal authDomainName As String, ByVal authUsername As String, ByVal authPassword As String)
        _authPassword = authPassword
        _authDomainName = authDomainName
        _authUsername = authUsername
        _rootDirectoryEntryPath = rootDirectoryEntryPath
    End Sub


    ''' <summary>
    ''' Leaves the directory path, domain and MAPI fields as Nothing, so readers should check
    ''' IsOffice365 before using them.
    ''' </summary>
    Public Sub New(ByVal Office365User As String, ByVal Office365Password As String)
        _authUsername = Office365User
        _authPassword = Office365Password
        _isOffice365 = True
    End Sub


    ''' <summary>
    ''' The directory credentials go into the Auth fields and the Office 365 credentials into the
    ''' MAPI fields. AuthDomainName stays Nothing.
    ''' </summary>
    Public Sub New(ByVal Office365User As String, ByVal Office365Password As String, ByVal rootDE As String, ByVal ldapUsername As String, ByVal ldapPass As String)
        _authUsername = ldapUsername
        _authPassword = ldapPass
        _rootDirectoryEntryPath = rootDE

        _mAPIAccount = Office365User
        _mAPIPassword = Office365Password

        _isOffice365 = True
        _isNewO365Pattern = True
    End Sub


    Private _isNewO365Pattern As Boolean
    Public ReadOnly Property IsNewO365Pattern() As Boolean
        Get
            Return _isNewO365Pattern
        End Get
    End Property

    Private _isOffice365 As Boolean
    Public ReadOnly Property IsOffice365() As Boolean
        Get
            Return _isOffice365
        End Get
    End Property


    Private _authPassword As String
    Public ReadOnly Property AuthPassword() As String
        Get
            Return _authPassword
        End Get
    End Property

    Private _authDomainName As String
    Public ReadOnly Property AuthDomainName() As String
        Get
            Return _authDomainName
        End Get
    End Property

    Private _authUsername As String
    Public ReadOnly Property AuthUsername() As String
        Get
            Return _authUsername
        End Get
    End Property


    Private _rootDirectoryEntryPath As String
    Public ReadOnly Property RootDirectoryEntryPath() As String
        Get
            Return _rootDirectoryEntryPath
        End Get
    End Property


    Private _mAPIAccount As String
    Public ReadOnly Property MAPIAccount() As String
        Get
            Return _mAPIAccount
        End Get
    End Property

    Private _mAPIPassword As String
    Public ReadOnly Property MAPIPassword() As String
        Get
            Return _mAPIPassword
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the bytes decode but cannot be deserialized, including a type the
    ''' binder rejects. Invalid or Nothing Base64 input throws from FromBase64String, because that
    ''' call sits outside the Try.
    ''' </summary>
    Public Shared Function GetInstructionPackage(ByVal PackageString As String) As DelegateResolverInstructionPackage
        Dim fmt As New BinaryFormatter()
        fmt.Binder = New PackageBinder()
        Dim strm As IO.MemoryStream = New IO.MemoryStream(Convert.FromBase64String(PackageString))
        Try
            Return DirectCast(fmt.Deserialize(strm), DelegateResolverInstructionPackage)
        Catch
            Return Nothing
        Finally
            ' Runs on both the success and failure paths, so the stream is closed even when
            ' Nothing is returned.
            strm.Close()
        End Try
    End Function

    Public Shared Function GetInstructionString(ByVal Package As DelegateResolverInstructionPackage) As String
        Dim formatter As New BinaryFormatter
        Dim stream As IO.MemoryStream = New IO.MemoryStream()
        formatter.Serialize(stream, Package)
        ' Serialize leaves the position at the end, so without this seek ReadBytes would return no
        ' bytes and the result would be an empty string.
        stream.Seek(0, IO.SeekOrigin.Begin)

        Dim reader As New IO.BinaryReader(stream)
        GetInstructionString = Convert.ToBase64String(reader.ReadBytes(CInt(reader.BaseStream.Length)))
        ' Closing the reader also closes the underlying memory stream.
        reader.Close()
    End Function

    'Only allows the package type itself to be read back from a package string
    Private NotInheritable Class PackageBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Matches only the full type name, using an ordinal comparison, and ignores assemblyName.
        ''' A package written by another build of the assembly therefore still binds to this type.
        ''' Any other name throws, which GetInstructionPackage turns into Nothing.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            If String.Equals(typeName, GetType(DelegateResolverInstructionPackage).FullName, StringComparison.Ordinal) Then
                Return GetType(DelegateResolverInstructionPackage)
            End If
            Throw New SerializationException("Unexpected type in instruction package.")
        End Function
    End Class

End Class


End Namespace
