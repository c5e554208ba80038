Imports System.Threading

''' <summary>
''' Keeps a set of network-latency monitors (NetControl), one per host key, stacked inside
''' MainPanel. AddHost derives a key from the host name, then creates, docks and starts a monitor,
''' or returns the one already under that key. RemoveHost derives the same key to stop, unhook and
''' dispose a monitor. Collapse changes from any monitor trigger a delayed panel refresh, and
''' closing the parent form stops ICMP on every monitor still held.
''' </summary>
Public Class NetControlHost

    ''' <summary>
    ''' Keys are lowercased, so lookups ignore case; each key maps to exactly one monitor.
    ''' </summary>
    Dim _hosts As New Dictionary(Of String, NetControl)
    Dim _parentForm As Form = Nothing


    Public Function AddHost(HostName As String, Optional OverrideIPAddress As Boolean = False, Optional IPAddress As System.Net.IPAddress = Nothing) As NetControl
        Dim hostKey As String = HostName

        If Not OverrideIPAddress Then
            If HostName.Contains(".") Then
                hostKey = Split(HostName, ".")(0)
                If hostKey.ToLower = "www" Then
                    hostKey = Split(HostName, ".")(1)
                End If

            End If
        End If

        ' An existing key returns the existing monitor unchanged, so a new IPAddress passed for it
        ' is ignored.
        If Not _hosts.ContainsKey(hostKey.ToLower) Then
            Dim newHost As New NetControl
            If OverrideIPAddress Then
                newHost.UseThisIP = IPAddress
            End If

            newHost.Hostname = HostName
            MainPanel.Controls.Add(newHost)
            newHost.Dock = DockStyle.Top
            ' Docking follows z-order, so this sets where the new monitor sits in the stack.
            newHost.SendToBack()
            newHost.startICMP()

            AddHandler newHost.CollapsedChanged, AddressOf Handle_CollapsedChanged

            _hosts.Add(hostKey.ToLower, newHost)
            AddHost = newHost
        Else
            AddHost = _hosts(hostKey.ToLower)
        End If
    End Function

    Public Sub RemoveHost(HostName As String)
        Dim hostKey As String = HostName

        ' Trying the full name first finds monitors added with an IP override, which are keyed by
        ' their whole name.
        If HostName.Contains(".") AndAlso Not _hosts.ContainsKey(HostName.ToLower) Then
            hostKey = Split(HostName, ".")(0)
            If hostKey.ToLower = "www" Then
                hostKey = Split(HostName, ".")(1)
            End If
        End If

        If _hosts.ContainsKey(hostKey.ToLower) Then
            ' ICMP is stopped and the handler removed before disposal, so a disposed control gets
            ' no further work or refresh callbacks.
            _hosts(hostKey.ToLower).stopICMP()
            RemoveHandler _hosts(hostKey.ToLower).CollapsedChanged, AddressOf Handle_CollapsedChanged
            MainPanel.Controls.Remove(_hosts(hostKey.ToLower))
            _hosts(hostKey.ToLower).Dispose()
            _hosts.Remove(hostKey.ToLower)

        End If
    End Sub

    Private Sub Handle_CollapsedChanged()
        ' Waits a second on a pool thread so the UI isn't blocked, then marshals Refresh back to
        ' the UI thread.
        ThreadPool.QueueUserWorkItem(Sub()
                                         Thread.Sleep(1000)
                                         Try
                                             MainPanel.BeginInvoke(Sub()
                                                                       MainPanel.Refresh()
                                                                   End Sub)
                                         Catch ex As ObjectDisposedException
                                         Catch ex As InvalidOperationException
                                         End Try
                                     End Sub)
    End Sub

    Private Sub NetControlHost_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The parent form is only known once the control is sited. Without one, closing never
        ' stops monitoring.
        _parentForm = Me.FindForm()
        If _parentForm IsNot Nothing Then
            AddHandler _parentForm.FormClosing, AddressOf Handler_ParentFormClosing
        End If

    End Sub

    Private Sub Handler_ParentFormClosing(sender As Object, e As System.ComponentModel.CancelEventArgs)
        ' This only stops polling; the controls stay in the panel and the dictionary.
        For Each entry In _hosts
            entry.Value.stopICMP()
        Next
    End Sub

End Class
