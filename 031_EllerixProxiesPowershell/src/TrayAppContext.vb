' TrayAppContext: the proxy's tray icon and menu; each menu choice is handed to the proxy as an event, and the icon shows when a request is being worked on.
Public Class TrayAppContext
    Inherits ApplicationContext
    Private ReadOnly _icon As New NotifyIcon With {.Icon = My.Resources.powershell_blue, .Text = "PowerShell Proxy", .Visible = True, .ContextMenuStrip = New ContextMenuStrip}
    Private ReadOnly _logging As ToolStripMenuItem
    ''' <summary>
    ''' The ByRef arguments let handlers write results back. Each menu action reads the value after
    ''' RaiseEvent returns, so with no handler attached it sees the default value.
    ''' </summary>
    Public Event ShutdownRequested(ByRef ignore As Boolean)
    Public Event EnableCmdletLoggingRequested(ByRef IsEnabled As Boolean)
    Public Event TotalConnectionsRequested(ByRef connectionCount As Integer)
    Public Event ViewLogsRequested()

    Public Sub New()
        With _icon.ContextMenuStrip.Items
            ' count starts at 0, so the box reports 0 connections when no handler sets it.
            .Add("Connections...", Nothing, Sub()
                                                 Dim count As Integer
                                                 RaiseEvent TotalConnectionsRequested(count)
                                                 MsgBox("Active connections to the proxy: " & count, MsgBoxStyle.Information, _icon.Text)
                                             End Sub)
            ' The handler sets enabled to the resulting logging state, and the menu image follows
            ' it. With no handler, enabled stays False and the image shows unchecked.
            _logging = New ToolStripMenuItem("Log cmdlets", My.Resources.unchecked_16, Sub()
                                                                                          Dim enabled As Boolean
                                                                                          RaiseEvent EnableCmdletLoggingRequested(enabled)
                                                                                          _logging.Image = If(enabled, My.Resources.checkbox_checked, My.Resources.unchecked_16)
                                                                                      End Sub)
            .Add(_logging)
            .Add("View logs", Nothing, Sub() RaiseEvent ViewLogsRequested())
            ' A handler that sets ignore to True cancels the shutdown. Otherwise the icon is
            ' hidden before ExitThread, so it does not stay in the tray after the loop ends.
            .Add("Shutdown", Nothing, Sub()
                                          Dim ignore As Boolean
                                          RaiseEvent ShutdownRequested(ignore)
                                          If Not ignore Then _icon.Visible = False : ExitThread()
                                      End Sub)
        End With
    End Sub

    ''' <summary>
    ''' Only the icon image changes; the tooltip text stays "PowerShell Proxy".
    ''' </summary>
    Public Sub SetIconGreen()
        _icon.Icon = My.Resources.powershell_green
    End Sub

    Public Sub SetIconGray()
        _icon.Icon = My.Resources.powershell_gray
    End Sub
End Class
