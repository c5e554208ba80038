' Symmetric decryption of the stored event scripts (ScriptExecutor.LoadScripts).
Imports System.Security.Cryptography

Namespace Encryption
    Public Class Data
        Public Property Bytes As Byte()
        Public Sub New(bytes As Byte())
            Me.Bytes = bytes
        End Sub
    End Class

    Public Class Symmetric
        Public Enum Provider
            RC2
        End Enum

        Private ReadOnly _alg As SymmetricAlgorithm
        Private ReadOnly _defaultIV As Boolean

        Public Sub New(provider As Provider, useDefaultInitializationVector As Boolean)
            _alg = RC2.Create()
            _defaultIV = useDefaultInitializationVector
        End Sub

        ' The key is the given bytes; the default IV is the key's first block.
        Public Function Decrypt(encrypted As Data, key As Data) As Data
            Dim iv(_alg.BlockSize \ 8 - 1) As Byte
            If _defaultIV Then Array.Copy(key.Bytes, iv, Math.Min(iv.Length, key.Bytes.Length))
            Using d = _alg.CreateDecryptor(key.Bytes, iv)
                Return New Data(d.TransformFinalBlock(encrypted.Bytes, 0, encrypted.Bytes.Length))
            End Using
        End Function
    End Class
End Namespace
