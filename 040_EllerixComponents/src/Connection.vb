' Connection: one cached credential (server, account, password); the account may be DOMAIN\user or user@domain.
Public Class Connection
    Public Property Server As String
    Public Property Username As String
    Public Property Password As String

    Public Sub New(server As String, user As String, password As String)
        Me.Server = server
        Username = user
        Me.Password = password
    End Sub

    Public ReadOnly Property Domain As String
        Get
            If Username Is Nothing Then Return ""
            If Username.Contains("\") Then Return Username.Split("\"c)(0)
            If Username.Contains("@") Then Return Username.Split("@"c)(1)
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The counterpart of Domain: both example forms give "bob". A plain name comes back unchanged,
    ''' and Nothing gives "".
    ''' </summary>
    Public ReadOnly Property UsernameWoDomain As String
        Get
            If Username Is Nothing Then Return ""
            If Username.Contains("\") Then Return Username.Split("\"c)(1)
            If Username.Contains("@") Then Return Username.Split("@"c)(0)
            Return Username
        End Get
    End Property
End Class
