' Registers a two-argument SQL function RegexGet(text, pattern) that returns the first substring
' of the text matching the pattern, or an empty string when nothing matches. It keeps its own
' pattern cache, separate from REGEX's, with the same lock, the same timestamp refresh on each
' call and the same hourly expiry by a background cleaner thread.
Imports System.Data.SQLite
Imports System.Threading
Imports System.Text.RegularExpressions

<SQLiteFunction(Name:="RegexGet", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class RegexGet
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
    Shared Sub New()
        Dim T As New Thread(Sub()
                                Do
                                    Thread.Sleep(15 * 1000)
                                    SyncLock _rxLocker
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
            ' A miss compiles and stores the pattern; a hit only stamps the current time, which
            ' keeps the cleaner from expiring it.
            If Not _rxCache.ContainsKey(args(1)) Then
                _rxCache(args(1)) = New _cache(New Regex(args(1), RegexOptions.Compiled), Now)
            Else
                _rxCache(args(1)).TS = Now
            End If
            rx = _rxCache(args(1)).RX
        End SyncLock
        ' The lock is released before matching, so concurrent calls share one Regex instance.
        Return rx.Match(Convert.ToString(args(0))).Value
    End Function
End Class
