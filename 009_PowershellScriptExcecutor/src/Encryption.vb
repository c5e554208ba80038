' Symmetric encryption of the stored event scripts (written by the script picker, read by ScriptExecutor.LoadScripts).
Imports System.Security.Cryptography

Namespace Encryption
    Public Class Data
        Public Property Bytes As Byte()
        Public Sub New(bytes As Byte())
            Me.Bytes = bytes
        End Sub
        Public Sub New(text As String, Optional unicode As Boolean = False)
            Bytes = If(unicode, System.Text.Encoding.Unicode, System.Text.Encoding.UTF8).GetBytes(text)
        End Sub
        Public ReadOnly Property Text As String
            Get
                Return System.Text.Encoding.UTF8.GetString(Bytes)
            End Get
        End Property
    End Class

    Public Class Symmetric
        Public Enum Provider
            RC2
            TripleDES
            DES
        End Enum

        Private ReadOnly _alg As SymmetricAlgorithm
        Private ReadOnly _defaultIV As Boolean

        Public Sub New(provider As Provider, useDefaultInitializationVector As Boolean)
            _alg = If(provider = Provider.TripleDES, CType(New TripleDESCryptoServiceProvider, SymmetricAlgorithm), If(provider = Provider.DES, DES.Create(), RC2.Create()))
            _defaultIV = useDefaultInitializationVector
        End Sub

        ' The key is the SHA-256 of the given bytes cut to the algorithm's largest key size (the
        ' callers' all-zero key material is a weak TripleDES key); the default IV is the key material's first block.
        Public Function Decrypt(encrypted As Data, key As Data) As Data
            Return Transform(encrypted, key, False)
        End Function

        Public Function Encrypt(plain As Data, key As Data) As Data
            Return Transform(plain, key, True)
        End Function

        Private Function Transform(input As Data, key As Data, encrypt As Boolean) As Data
            Dim iv(_alg.BlockSize \ 8 - 1) As Byte
            If _defaultIV Then Array.Copy(key.Bytes, iv, Math.Min(iv.Length, key.Bytes.Length))
            Dim k = SHA256.Create().ComputeHash(key.Bytes).Take(_alg.LegalKeySizes(0).MaxSize \ 8).ToArray
            Using t = If(encrypt, _alg.CreateEncryptor(k, iv), _alg.CreateDecryptor(k, iv))
                Return New Data(t.TransformFinalBlock(input.Bytes, 0, input.Bytes.Length))
            End Using
        End Function
    End Class
End Namespace
