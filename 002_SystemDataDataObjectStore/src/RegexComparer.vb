' Registers a two-argument SQL function REGEX(text, pattern) that returns whether the text matches
' the pattern. Compiled Regex objects are cached per pattern string in a shared dictionary guarded
' by one lock. Each call refreshes the entry's timestamp, and a background thread started by the
' shared constructor drops entries unused for over an hour.
Imports System.Data.SQLite
Imports System.Threading
Imports System.Text.RegularExpressions

<SQLiteFunction(Name:="REGEX", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class RegexComparer
    Inherits SQLiteFunctionEx
    Private Class _cache
        Public RX As Regex
        Public TS As Date

        Public Sub New(rX As Regex, tS As Date)
            Me.RX = rX
            Me.TS = tS
        End Sub
    End Class
    Private Shared _rxCache As New Dictionary(Of String, _cache)
    Private Shared _rxLocker As New Object()
    ''' <summary>
    ''' Runs once for the type; the cleaner wakes every 15 seconds and, as a background thread, does
    ''' not keep the process alive.
    ''' </summary>
    Shared Sub New()
        Dim T As New Thread(Sub()
                                Do
                                    Thread.Sleep(15 * 1000)
                                    SyncLock _rxLocker
                                        ' ToArray copies the entries so removing keys does not
                                        ' disturb the loop.
                                        For Each kvp In _rxCache.ToArray
                                            If Now.Subtract(kvp.Value.TS).TotalMinutes > 60 Then
                                                _rxCache.Remove(kvp.Key)
                                            End If
                                        Next
                                    End SyncLock
                                Loop
                            End Sub)
        With T
            .Name = "SQLiteDBOFramework.RegexComparer.CacheCleaner"
            .IsBackground = True
            .Start()
        End With
    End Sub
    Public Overrides Function Invoke(args() As Object) As Object
        Dim rx As Regex
        SyncLock _rxLocker
            If Not _rxCache.ContainsKey(args(1)) Then
                _rxCache(args(1)) = New _cache(New Regex(args(1), RegexOptions.Compiled), Now)
            Else
                _rxCache(args(1)).TS = Now
            End If
            rx = _rxCache(args(1)).RX
        End SyncLock
        ' Matching happens after the lock is released, so calls do not wait on each other.
        Return rx.IsMatch(Convert.ToString(args(0)))
    End Function
End Class
