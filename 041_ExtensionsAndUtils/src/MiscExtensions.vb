' MiscExtensions: window messages (user32 on Windows, Mono's own message pump elsewhere) and script-text helpers.
Imports System.Reflection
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
        Dim xplat = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim send = xplat.GetMethod("SendMessage", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {GetType(IntPtr), xplat.Assembly.GetType("System.Windows.Forms.Msg"), GetType(IntPtr), GetType(IntPtr)}, Nothing)
        Return CType(send.Invoke(Nothing, {hWnd, [Enum].ToObject(send.GetParameters()(1).ParameterType, CInt(msg)), wParam, lParam}), IntPtr)
    End Function

    Public Function EscapePSSingleQuotes(value As String) As String
        Return ExtensionsAndUtils.StringExtensions.EscapePSSingleQuotes(value)
    End Function
End Module
