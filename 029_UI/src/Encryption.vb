' UI.Encryption: what frmLinkedCredentials stores linked-mailbox credentials with: PowershellScriptExcecutor.Encryption, which the engine reads them back with.
Namespace Encryption
    ''' <summary>
    ''' Wraps the base Data type, and both constructors pass their argument straight to the base.
    ''' </summary>
    Public Class Data
        Inherits PowershellScriptExcecutor.Encryption.Data
        Public Sub New(bytes As Byte())
            MyBase.New(bytes)
        End Sub
        Public Sub New(text As String)
            MyBase.New(text)
        End Sub
    End Class

    Public Class Symmetric
        Inherits PowershellScriptExcecutor.Encryption.Symmetric
        Public Class Encrypted
            Inherits Data
            Public Sub New(bytes As Byte())
                MyBase.New(bytes)
            End Sub
        End Class

        Public Sub New(provider As Provider, useDefaultInitializationVector As Boolean)
            MyBase.New(provider, useDefaultInitializationVector)
        End Sub

        ''' <summary>
        ''' Shadows hides the base Encrypt, so the result's Bytes are rewrapped as the local
        ''' Encrypted type; a call through a base-typed reference still runs the base method.
        ''' </summary>
        Public Shadows Function Encrypt(plain As Data, key As Data) As Encrypted
            Return New Encrypted(MyBase.Encrypt(plain, key).Bytes)
        End Function

        ''' <summary>
        ''' Same rewrapping as Encrypt, returning the local Data type.
        ''' </summary>
        Public Shadows Function Decrypt(encrypted As Data, key As Data) As Data
            Return New Data(MyBase.Decrypt(encrypted, key).Bytes)
        End Function
    End Class
End Namespace
