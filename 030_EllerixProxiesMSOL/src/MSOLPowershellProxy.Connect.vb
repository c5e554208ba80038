' MSOLPowershellProxy: creating the Graph session for the worker's user.
Imports System.Management.Automation

Partial Public Class MSOLPowershellProxy
    Public Sub ConnectMSOLPowershell(username As String, password As String)
        _creds = New PSCredential(username, New Net.NetworkCredential(username, password).SecurePassword)
        Dim ps As New Global.Powershell.PSGraph.Powershell(New Global.Powershell.HeadlessPowershellHost(_creds))
        ps.Connect()
        ' The session is connected before the lock is taken, so a reader of _ready under
        ' _readyCheckLocker never sees True before _ps is set. If Connect throws, _ps and _ready
        ' keep their old values but _creds is already replaced.
        SyncLock _readyCheckLocker
            _ps = ps
            _ready = True
        End SyncLock
    End Sub
End Class
