' Holds the nested helper types used by the migration form. Some record results: MAPI connection
' checks, logins and failed auto-assignments. Two are disposable: one owns a MAPI session, and one
' holds a named system mutex for its lifetime, so both suit Using blocks. Encryption derives a
' TripleDES key and IV from a string, and its Base64 output decrypts only with an instance built
' from the same key string.
Imports System.Threading
Imports Mapi.NET

Partial Public Class FormMigration

    ''' <summary>
    ''' Collects one Info per server and one per database tested. The list references are read-only,
    ''' but items can still be added.
    ''' </summary>
    Private Class MapiConnectionResults

        Public Class Info

            ''' <summary>
            ''' ErrorText defaults to an empty string, so a successful entry needs no message.
            ''' </summary>
            Public Sub New(ByVal type As String, ByVal name As String, ByVal site As String, ByVal success As Boolean, Optional ByVal errorText As String = "")
                Me.Type = type
                Me.Name = name
                Me.Site = site
                Me.Success = success
                Me.ErrorText = errorText
            End Sub

            Public Type As String
            Public Name As String
            Public Site As String
            Public Success As Boolean
            Public ErrorText As String

        End Class

        Public ReadOnly ServerList As New List(Of Info)
        Public ReadOnly DBList As New List(Of Info)

    End Class

    Public Class CloudError
        Inherits System.Exception
    End Class

    ''' <summary>
    ''' Owns a MAPI session, so disposing this object disposes the session. The session stays
    ''' Nothing until a caller assigns it.
    ''' </summary>
    Private Class MapiObjects
        Implements IDisposable

        Public session As Session = Nothing

        Private disposedValue As Boolean = False

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Me.disposedValue = False Then
                ' The session is disposed only on the explicit Dispose path, not from a finalizer.
                If disposing AndAlso session IsNot Nothing Then session.Dispose()
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class
    ''' <summary>
    ''' Acquires a named system mutex in the constructor and releases it on Dispose. This serializes
    ''' work across processes that use the same name.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable
        Private disposedValue As Boolean = False        ' To detect redundant calls
        Private m As Mutex

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If m IsNot Nothing Then
                        Try
                            ' ReleaseMutex throws when the calling thread does not own the mutex,
                            ' so Dispose should run on the constructing thread. The exception is
                            ' swallowed so that Close still runs.
                            m.ReleaseMutex()
                        Catch
                        End Try
                        m.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub


        Public Sub New(Name As String)
            Try


                ' A backslash in a mutex name is read as a namespace separator, so it and the
                ' colon are replaced to keep path-like names usable.
                Name = Name.Replace(":", "_").Replace("\", "_")

                m = New Mutex(False, Name)
                ' Blocks until the mutex is free. If the previous owner ended without releasing
                ' it, AbandonedMutexException is raised, but ownership still passes here, so the
                ' exception is ignored.
                If m IsNot Nothing Then m.WaitOne()
            Catch ex As Threading.AbandonedMutexException
            End Try
        End Sub
    End Class

    Private Class Encryption
        Private des As New System.Security.Cryptography.TripleDESCryptoServiceProvider
        Private utf8 As New System.Text.UTF8Encoding

        Private keyValue As Byte()

        Public Property Key() As Byte()
            Get
                Return keyValue
            End Get
            Set(ByVal value As Byte())
                keyValue = value
            End Set
        End Property

        Private iVValue As Byte()

        Public Property iV() As Byte()
            Get
                Return iVValue
            End Get
            Set(ByVal value As Byte())
                iVValue = value
            End Set
        End Property

        Sub New(ByVal key As String)
            ' The IV is the string hash widened to Long, giving 8 bytes to match the TripleDES
            ' block size.
            Me.New(keyStringToSizedBytes(key), BitConverter.GetBytes(CLng(key.GetHashCode)))
        End Sub

        Private Shared Function keyStringToSizedBytes(Key As String) As Byte()
            ' A short key gets a padded copy of itself appended. For example, "abc" becomes "abc"
            ' plus "abc" and three character-160 pads, 9 characters in all, so chunkLength is 1.
            ' An empty key becomes six pad characters.
            If Key.Length < 6 Then Key += (Key.PadRight(6, ChrW(160)))
            ' Six 4-byte hashes give the 24-byte key. With 14 characters, chunkLength is 2 and the
            ' last chunk takes the 4 left over.
            Dim chunkLength As Integer = Key.Length \ 6
            Dim keyBytes As New List(Of Byte)
            For i As Integer = 0 To 4
                keyBytes.AddRange(BitConverter.GetBytes(Key.Substring(i * chunkLength, chunkLength).GetHashCode))
            Next
            keyBytes.AddRange(BitConverter.GetBytes(Key.Substring(5 * chunkLength).GetHashCode))
            Return keyBytes.ToArray
        End Function
        Sub New(ByVal key As Byte(), ByVal iV As Byte())
            keyValue = key
            iVValue = iV
        End Sub

        Function Decrypt(ByVal bytes As Byte()) As Byte()
            Return Transform(bytes, des.CreateDecryptor(keyValue, iVValue))
        End Function

        Function Encrypt(ByVal bytes As Byte()) As Byte()
            Return Transform(bytes, des.CreateEncryptor(keyValue, iVValue))
        End Function

        Function Decrypt(ByVal text As String) As String
            Dim RtnData As Byte() = Convert.FromBase64String(text)
            RtnData = Transform(RtnData, des.CreateDecryptor(keyValue, iVValue))
            Return utf8.GetString(RtnData)
        End Function

        Function Encrypt(ByVal text As String) As String
            Dim bytes As Byte() = utf8.GetBytes(text)
            bytes = Transform(bytes, des.CreateEncryptor(keyValue, iVValue))
            Return Convert.ToBase64String(bytes)
        End Function

        Private Function Transform(ByVal input As Byte(), ByVal cryptoTransform As System.Security.Cryptography.ICryptoTransform) As Byte()

            Dim memStream As New System.IO.MemoryStream
            Dim crypStream As New System.Security.Cryptography.CryptoStream(memStream, cryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)
            crypStream.Write(input, 0, input.Length)
            ' FlushFinalBlock writes the last padded block. Without it, encrypted output would be
            ' short and decryption would lose its final bytes.
            crypStream.FlushFinalBlock()

            memStream.Position = 0
            ' An upper bound of Length - 1 sizes the array to exactly the bytes produced, and zero
            ' bytes gives an empty array.
            Dim result(CInt(memStream.Length - 1)) As Byte
            memStream.Read(result, 0, result.Length)

            memStream.Close()
            crypStream.Close()

            Return result
        End Function
    End Class

    Private Class FailedAutoAssign
        Public Name As String

        Private _ex As Exception

        Public Sub New(UserName As String, Err As Exception)
            Name = UserName
            _ex = Err
        End Sub
        ''' <summary>
        ''' Returns the full exception text with type and stack trace. The stored exception is not
        ''' checked for Nothing.
        ''' </summary>
        Public ReadOnly Property ExMessage As String
            Get
                Return _ex.ToString
            End Get
        End Property
    End Class

    Private Class LoginResult
        Public Result As Boolean
        Public HasError As Boolean
        Public ErrorMessage As String
        ''' <summary>
        ''' Leaves Result and HasError False and ErrorMessage Nothing.
        ''' </summary>
        Public Sub New()

        End Sub
        Public Sub New(BolResult As Boolean, BolHasError As Boolean, Optional StrError As String = "")
            Result = BolResult
            HasError = BolHasError
            ErrorMessage = StrError
        End Sub
    End Class

End Class
