' Holds the form's private helper types: a wrapper that owns a named system-wide mutex for its
' lifetime, a TripleDES wrapper that turns a string into a key and IV and encrypts bytes or UTF-8
' text, and two small result records. Creating a MutexThis blocks until the mutex is owned, and
' Dispose releases it, so the two calls bracket the guarded work. The encryption side encrypts and
' decrypts symmetrically with the same key and IV.
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Security.Principal
Imports Ellerix.TORRADORCommon
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings
Imports DevExpress.XtraPrinting
Imports Infragistics.Win.UltraWinStatusBar
Imports Ellerix.TORRADORProxyConfig.ProxyConfig
Imports Ellerix.CommonClasses.SMA.PSGraph
Imports System.ServiceProcess
Imports DevExpress.XtraReports.UI

Partial Public Class FormMigrationLight
    Inherits Form


    Partial Private Class MutexThis
        Implements IDisposable
        Private disposedValue As Boolean = False        ' Dupliziert, um überflüssige Aufrufe zu erkennen.

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The flag makes a second Dispose a no-op.
            If Not Me.disposedValue Then
                If disposing Then
                    If m IsNot Nothing Then
                        Try
                            ' ReleaseMutex throws when the current thread does not own the mutex;
                            ' swallowing that lets Close still run.
                            m.ReleaseMutex()
                        Catch
                        End Try
                        m.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub


        Public Sub New(ByVal Name As String)
            Try
                ' A backslash in a mutex name is read as a namespace prefix such as Global\, so
                ' colons and backslashes become underscores and a path-like name stays one flat
                ' name.
                Name = Name.Replace(":", "_").Replace("\", "_")
                m = New Mutex(False, Name)
                If m IsNot Nothing Then
                    ' Waits with no timeout until this thread owns the mutex. An
                    ' AbandonedMutexException still hands over ownership, so ignoring it leaves
                    ' the object holding the mutex.
                    m.WaitOne()
                End If
            Catch ex As AbandonedMutexException

            End Try
        End Sub
    End Class

    Private Class Encryption
        Private des As New TripleDESCryptoServiceProvider
        Private utf8 As New UTF8Encoding
        Private keyValue As Byte()
        Private iVValue As Byte()
        Public Property Key() As Byte()
            Get
                Return keyValue
            End Get
            Set(value As Byte())
                keyValue = value
            End Set
        End Property
        Public Property iV() As Byte()
            Get
                Return iVValue
            End Get
            Set(value As Byte())
                iVValue = value
            End Set
        End Property

        Public Sub New(ByVal key As String)
            ' The IV is the 8 bytes of the key string's hash code widened to Long, matching the
            ' 8-byte TripleDES block.
            Me.New(keyStringToSizedBytes(key), BitConverter.GetBytes(CType(key.GetHashCode, Long)))
        End Sub
        ''' <summary>
        ''' Builds a 24-byte (192-bit) TripleDES key from six 4-byte hash codes of consecutive
        ''' slices of the string.
        ''' </summary>
        Private Shared Function keyStringToSizedBytes(ByVal Key As String) As Byte()
            ' Shorter keys are lengthened first, so each of the six slices has at least one
            ' character; "abc" becomes 9 characters and each slice is 1 long.
            If Key.Length < 6 Then
                ' Auffüllen
                Key += Key.PadRight(6, ChrW(&HA0))
            End If
            ' For a 14-character key, len is 2: five slices start at 0, 2, 4, 6 and 8, and the
            ' sixth takes the remaining 4 characters from 10.
            Dim len As Integer = Key.Length \ 6
            Dim arr As List(Of Byte) = New List(Of Byte)
            For i As Integer = 0 To 4
                arr.AddRange(BitConverter.GetBytes(Key.Substring(i * len, len).GetHashCode))
            Next
            arr.AddRange(BitConverter.GetBytes(Key.Substring(5 * len).GetHashCode))
            Return arr.ToArray
        End Function
        Public Sub New(ByVal key As Byte(), ByVal iV As Byte())
            keyValue = key : iVValue = iV 'value copy
        End Sub

        Public Function Decrypt(ByVal bytes As Byte()) As Byte()
            Return Transform(bytes, des.CreateDecryptor(keyValue, iVValue))
        End Function
        Public Function Encrypt(ByVal bytes As Byte()) As Byte()
            Return Transform(bytes, des.CreateEncryptor(keyValue, iVValue))
        End Function

        Public Function Decrypt(ByVal text As String) As String
            ' Expects Base64 text in the form Encrypt(String) produces.
            Dim bytes As Byte() = Convert.FromBase64String(text)
            Dim decrypted As Byte() = Transform(bytes, des.CreateDecryptor(keyValue, iVValue))
            Return utf8.GetString(decrypted)
        End Function
        Public Function Encrypt(ByVal text As String) As String
            Dim bytes As Byte() = utf8.GetBytes(text)
            Dim encrypted As Byte() = Transform(bytes, des.CreateEncryptor(keyValue, iVValue))
            Return Convert.ToBase64String(encrypted)
        End Function

        ''' <summary>
        ''' FlushFinalBlock completes the last block; with the provider's default padding,
        ''' encrypting 5 bytes yields 8 and encrypting 8 yields 16. The result is then copied out of
        ''' the stream.
        ''' </summary>
        Private Function Transform(ByVal input As Byte(), ByVal cryptoTransform As ICryptoTransform) As Byte()
            Dim memStream As New MemoryStream()
            Dim cryptStream As New CryptoStream(memStream, cryptoTransform, CryptoStreamMode.Write)
            cryptStream.Write(input, 0, input.Length)
            cryptStream.FlushFinalBlock()
            memStream.Position = 0
            Dim result(CInt(memStream.Length - 1)) As Byte
            memStream.Read(result, 0, result.Length)
            memStream.Close()
            cryptStream.Close()
            Return result
        End Function
    End Class

    Private Class FailedAutoAssign
        Public Name As String
        Private _ex As Exception
        Public ReadOnly Property ExMessage As String
            Get
                ' Returns the full exception text, including the type and stack trace, not only
                ' its message.
                Return _ex.ToString()
            End Get
        End Property

        Public Sub New(ByVal UserName As String, ByVal Err As Exception)
            Name = UserName
            _ex = Err
        End Sub
    End Class

    ''' <summary>
    ''' Result and HasError are separate flags, so a refused login can be told apart from one that
    ''' failed with an error; the empty constructor leaves both False.
    ''' </summary>
    Private Class LoginResult

        Public Result As Boolean
        Public HasError As Boolean
        Public ErrorMessage As String

        Public Sub New()

        End Sub
        Public Sub New(ByVal BolResult As Boolean, ByVal BolHasError As Boolean, Optional ByVal StrError As String = "")
            Result = BolResult
            HasError = BolHasError
            ErrorMessage = StrError
        End Sub
    End Class

End Class
