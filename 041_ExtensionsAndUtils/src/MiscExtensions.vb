' MiscExtensions: window messages (user32 on Windows; under Mono, WM_SETCURSOR sets the window's cursor from the wait-cursor state, which Mono's Application.UseWaitCursor = False leaves on) and script-text helpers.
Imports System.Runtime.InteropServices

Public Enum WM As Integer
    SETCURSOR = &H20
End Enum

Public Module MiscExtensions
    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Function User32SendMessage(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    Public Function SendMessage(hWnd As IntPtr, msg As WM, wParam As IntPtr, lParam As IntPtr) As IntPtr
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then Return User32SendMessage(hWnd, msg, wParam, lParam)
        Dim window = Control.FromHandle(hWnd)
        If msg = WM.SETCURSOR AndAlso window IsNot Nothing Then window.Cursor = If(Application.UseWaitCursor, Cursors.WaitCursor, Nothing)
        Return IntPtr.Zero
    End Function

    Public Function EscapePSSingleQuotes(value As String) As String
        Return ExtensionsAndUtils.StringExtensions.EscapePSSingleQuotes(value)
    End Function
End Module
