' FrmPopOut: the window a NetControl moves into when expanded; closing it docks the control back (NetControl.DoCollapse sets CanClose first).
Public Class FrmPopOut
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm
    Public Property NetCtl As NetControl
    Public Property CanClose As Boolean

    Public Sub New()
        ClientSize = New Size(640, 306)
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If Not CanClose AndAlso NetCtl IsNot Nothing Then
            e.Cancel = True
            NetCtl.CloseFromPopOut()
            Return
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
