''' <summary>
''' A form whose two store-type check boxes share one CheckedChanged handler, which does nothing.
''' </summary>
Public Class frmSelectTypeForStoreAssignment

    Private Sub chkStoreType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkReprovisioned.CheckedChanged, chkAssigned.CheckedChanged

    End Sub
End Class
