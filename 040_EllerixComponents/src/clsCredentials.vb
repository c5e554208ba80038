' clsCredentials: the user's credential cache, one entry per server, kept in a file encrypted for the current user.
Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' The cache is the list itself; Load and Save convert it to and from the encrypted file.
''' </summary>
Public Class clsCredentials
    Inherits List(Of Connection)

    Private Shared ReadOnly Property FilePath As String
        Get
            ' Kept under the user's roaming application data folder, in Ellerix\Credentials.dat.
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Ellerix", "Credentials.dat")
        End Get
    End Property

    Public Shared Function Load() As clsCredentials
        Dim ret As New clsCredentials
        If Not File.Exists(FilePath) Then Return ret
        ' DPAPI with CurrentUser scope and no extra entropy: only the same Windows user can
        ' decrypt the file.
        Dim data = ProtectedData.Unprotect(File.ReadAllBytes(FilePath), Nothing, DataProtectionScope.CurrentUser)
        Using r As New BinaryReader(New MemoryStream(data))
            ' The layout mirrors Save: an Int32 count, then server, user and password as
            ' length-prefixed strings per entry; a missing file yields an empty cache.
            For i = 1 To r.ReadInt32
                ret.Add(New Connection(r.ReadString, r.ReadString, r.ReadString))
            Next
        End Using
        Return ret
    End Function

    Public Sub Save()
        Using ms As New MemoryStream, w As New BinaryWriter(ms)
            w.Write(Count)
            For Each c In Me
                ' Nothing is written as "", so a reload gives empty strings rather than Nothing.
                w.Write(If(c.Server, "")) : w.Write(If(c.Username, "")) : w.Write(If(c.Password, ""))
            Next
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
            File.WriteAllBytes(FilePath, ProtectedData.Protect(ms.ToArray, Nothing, DataProtectionScope.CurrentUser))
        End Using
    End Sub

    Public Sub AddCredential(user As String, password As String, server As String)
        ' One entry per server, compared without case; saving again replaces the old entry and
        ' moves it to the end.
        RemoveAll(Function(c) String.Equals(c.Server, server, StringComparison.OrdinalIgnoreCase))
        Add(New Connection(server, user, password))
    End Sub
End Class
