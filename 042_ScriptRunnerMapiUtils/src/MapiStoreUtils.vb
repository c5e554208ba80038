Namespace EllerixScripting
    ' Handed to the OpenSourceMailboxStore / OpenTargetMailboxStore event scripts as "mbxutils":
    ' the opened mailbox store the script works on.
    Public Class MapiStoreUtils
        Public ReadOnly Property Store As Mapi.NET.Store

        Public Sub New(store As Mapi.NET.Store)
            Me.Store = store
        End Sub
    End Class
End Namespace
