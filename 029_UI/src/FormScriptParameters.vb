' Fills a list view with the script parameters, keying each item by its Id, showing its formatted
' Id and putting its description in a sub-item. Right-clicking selects the item under the pointer
' so the Copy menu item can copy that item's text; the add button only closes the form.
Imports Ellerix.TORRADORCommon.DomainObjects

Public Class FormScriptParameters
    Private oParameterCollection As ParametersCollection

    Private Sub FormScriptParameters_Load(sender As Object, e As EventArgs) Handles Me.Load
        If My.Application.IsOem Then
            Me.Icon = My.Resources.NP_32x32
        End If

        Try
            Dim item As New Infragistics.Win.UltraWinListView.UltraListViewItem

            oParameterCollection = Ellerix.TORRADORCommon.HelperClass.ScriptParameters()

            For Each oParameter As ScriptParameter In oParameterCollection
                item = lstvScriptParameters.Items.Add(oParameter.Id, oParameter.FormattedId)
                item.SubItems("Description").Value = oParameter.Description
            Next

        Catch ex As Exception
            Throw ex
        End Try
        ' Sorting is set after the items are filled, so they are ordered ascending by their
        ' formatted Id text.
        lstvScriptParameters.MainColumn.Sorting = Infragistics.Win.UltraWinListView.Sorting.Ascending
    End Sub

    Private Sub butAddParameters_Click(sender As Object, e As EventArgs) Handles butAddParameters.Click
        Me.Close()
    End Sub

    Private Sub lstvScriptParameters_MouseDown(sender As Object, e As MouseEventArgs) Handles lstvScriptParameters.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim list As Infragistics.Win.UltraWinListView.UltraListView = CType(sender, Infragistics.Win.UltraWinListView.UltraListView)
            Dim item As Infragistics.Win.UltraWinListView.UltraListViewItem = list.ItemFromPoint(e.X, e.Y, True)
            ' Selection is cleared even when the click misses every item, which leaves nothing for
            ' Copy to act on.
            list.SelectedItems.Clear()
            If item IsNot Nothing Then
                list.SelectedItems.Add(item)
            End If
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        ' Copy acts only when exactly one item is selected.
        If lstvScriptParameters.SelectedItems.Count = 1 Then
            Clipboard.SetText(lstvScriptParameters.SelectedItems.First.Text)
        End If
    End Sub
End Class
