' The suite's own exception with its message texts.
Namespace ExceptionHandling
    <Serializable>
    Public Class TorradorException
        Inherits ApplicationException
        ''' <summary>
        ''' As a format string, the placeholder sits directly before "is", so the inserted text must
        ''' carry its own trailing space: "Name " gives "Name is not set."
        ''' </summary>
        Public Const NullReference As String = "{0}is not set."
        Public Const FileNotFound As String = "The file was not found."
        Public Const FilePathTooLong As String = "The file path is too long."
        Public Const FileUnauthorizedAccess As String = "Access to the file was denied."
        Public Sub New(Message As String)
            MyBase.New(Message)
        End Sub
    End Class
End Namespace
