Imports Ellerix.Classes.ADObjectBrowser
Imports Infragistics.Win.UltraWinDataSource
Imports Xunit

''' <summary>
''' ShowDialog blocks, so the picker is driven by timer ticks that run on its message loop, one step
''' per tick.
''' </summary>
Public Class AccountPickerTests
    ' The wizard's Browse AD: pick users from an OU of the source directory stand-in.
    <Fact>
    Sub UsersPickedFromAnOUComeBackWithTheirAttributes()
        Dim f As New frmAccountPicker(False, {"ObjectGUID", "distinguishedName", "mail", "samaccountname"})
        f._PublicItems.SetRoot("127.0.0.2", "Administrator", "SOURCE", "P@ssw0rd", "", False)
        f._PublicItems.AllowMultiSelect = True
        ' This DN is left out of the grid, which the DoesNotContain check on the shown rows
        ' confirms.
        f._PublicItems.ExcludedDNs = {"CN=Bob Baker,OU=Staff,DC=source,DC=local"}
        Dim tree = Field(Of TreeView)(f, "AdTree"), grid = Field(Of DataGridView)(f, "gridMain")
        Dim shown As New List(Of String)
        ' The 300 ms between ticks gives each step time to load its tree nodes or grid rows before
        ' the next step reads them.
        Dim t As New Timer With {.Interval = 300}
        Dim [step] = 0
        AddHandler t.Tick, Sub()
                               Select Case [step]
                                   Case 0 : tree.SelectedNode.Expand()
                                   ' Step 1 selects the child by its relative-name text, which
                                   ' fills the grid with that OU's users.
                                   Case 1 : tree.SelectedNode = tree.SelectedNode.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "OU=Staff")
                                   Case 2
                                       For Each r As DataGridViewRow In grid.Rows
                                           ' Each row's cell values are joined with "|" so that
                                           ' later checks can look for a name anywhere in the row.
                                           shown.Add(String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value)))
                                           r.Selected = shown.Last.Contains("Alice") OrElse shown.Last.Contains("Carol")
                                       Next
                                   ' The timer stops before OK is clicked, so no tick runs after
                                   ' the dialog has closed.
                                   Case 3 : t.Stop() : Field(Of Button)(f, "btnOK").PerformClick()
                               End Select
                               [step] += 1
                           End Sub
        ' The timer starts only when the form is shown, so step 0 finds the root node already
        ' selected.
        AddHandler f.Shown, Sub() t.Start()
        Assert.Equal(DialogResult.OK, f.ShowDialog())
        Assert.DoesNotContain(shown, Function(s) s.Contains("Bob"))
        ' The names are sorted because the order of the selected rows is not what is tested.
        Dim picked = f._PublicItems.SelectedRows().Rows.Cast(Of UltraDataRow).Select(Function(r) CStr(r("samaccountname"))).OrderBy(Function(s) s)
        Assert.Equal({"alice", "carol"}, picked.ToArray)
    End Sub
End Class
