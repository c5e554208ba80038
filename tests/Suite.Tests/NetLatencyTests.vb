Imports System.Threading
Imports Ellerix.UI.Controls.CtlNetLatency
Imports Xunit

Public Class NetLatencyTests
    ' As the console adds and removes latency hosts (FrmNewConsole.RegistryLatencyAndSpns.vb).
    <Fact>
    Sub AProbeToLocalhostReportsUntilItsHostIsRemoved()
        ' The host control sits in a shown form so that the probe's timer and UI updates can run.
        Using f As New Form, hosts As New NetControlHost With {.Dock = DockStyle.Fill}
            f.Controls.Add(hosts)
            f.Show()
            Dim probe = hosts.AddHost("localhost")
            ' A 100 ms interval lets two tests finish well within the wait loop below.
            probe.TestIntervalInmilliseconds = 100
            ' A differently written name gives back the existing probe instead of adding a second
            ' one.
            Assert.Same(probe, hosts.AddHost("LOCALHOST.localdomain"))
            Dim status = Field(Of Object)(probe, "_lbllastNetMessage")
            ' Waits at most 100 × 50 ms = 5 s, pumping messages so that the probe's results reach
            ' its label.
            For wait = 1 To 100
                If probe.TotalPingTests >= 2 Then Exit For
                Application.DoEvents()
                Thread.Sleep(50)
            Next
            Application.DoEvents()
            Assert.Equal("Success", status.Values.ExtraText)
            ' Removal by yet another spelling must find the same host.
            hosts.RemoveHost("localhost.localdomain")
            Assert.DoesNotContain(probe, Field(Of Control)(hosts, "_MainPanel").Controls.Cast(Of Control))
            ' The count must not change over 500 ms once the host is removed, which shows the
            ' probe stopped testing.
            Thread.Sleep(500)
            Dim count = probe.TotalPingTests
            Thread.Sleep(500)
            Assert.Equal(count, probe.TotalPingTests)
        End Using
    End Sub
End Class
