' ADBrowserAuthPackage: the directory server and credentials the browser binds with.
Imports System.DirectoryServices

Public Class ADBrowserAuthPackage
    Public Property ServerName As String
    Public Property Port As Integer = 389
    Public Property Domain As String
    Public Property UserName As String
    Public Property Password As String
    Public Property authenticationType As AuthenticationTypes = AuthenticationTypes.Secure
End Class
