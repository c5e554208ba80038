''' <summary>
''' A designer-backed control whose content group box click handler does nothing.
''' </summary>
Public Class EllerixMasterDialogCtl

    Private Sub ContentGroupBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentGroupBox.Click

    End Sub
End Class
