#Region "GlassMouse"
Imports System.Text.Encoding
Imports System.Windows.Forms
Namespace WinForms
''' <summary>
''' IDisposable Wait Cursor (Hourglass)
''' </summary>
Public Class HourGlass : Implements IDisposable
    ''' <summary>
    ''' Enable /disable the wait cursor
    ''' </summary>
    ''' <value>Setting True shows the wait cursor</value>
    ''' <returns>True if the wait cursor is shown</returns>
    Public Shared Property Enabled() As Boolean
        Get
            Return Application.UseWaitCursor
        End Get

        Set(value As Boolean)
            If value = Application.UseWaitCursor Then Exit Property
            Application.UseWaitCursor = value
            For Each frm As Form In Application.OpenForms.OfType(Of Form)()
                If frm IsNot Nothing AndAlso frm.Handle <> IntPtr.Zero Then MiscExtensions.SendMessage(frm.Handle, WM.SETCURSOR, frm.Handle, CType(1, IntPtr))
            Next
        End Set
    End Property

    ''' <summary>
    ''' Constructor sets the wait cursor immediately
    ''' </summary>
    Public Sub New()
        Enabled = True
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            Enabled = False

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
End Namespace
#End Region
