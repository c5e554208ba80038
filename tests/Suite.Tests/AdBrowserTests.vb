Imports System.DirectoryServices
Imports Ellerix.TORRADORAdBrowser
Imports Infragistics.Win.UltraWinTree
Imports Xunit

Public Class AdBrowserTests
    ' As the wizard's recipient picker opens the browser on the source domain controller (FormMigration.RecipientBrowseAndPlatform.vb).
    <Fact>
    Sub RecipientModeListsTheMailEnabledUsersAndFillsThePickedOne()
        ' The form is shown before initialising so the browser's controls have handles.
        Using f As New Form, browser As New AdBrowser With {.Dock = DockStyle.Fill}
            f.Controls.Add(browser)
            f.Show()
            browser.InitializeBrowser(New ADBrowserAuthPackage With {.ServerName = "127.0.0.2", .Port = 389, .Domain = "SOURCE", .UserName = "Administrator", .Password = "P@ssw0rd", .authenticationType = AuthenticationTypes.FastBind}, AdBrowser.AllowedObjectTypes.Recipient, True)
            ' The tree is a private field read through Field; its single root is the domain's DN.
            Dim tree = Field(Of UltraTree)(browser, "_treeview2"), root = tree.Nodes(0)
            Assert.Equal("DC=source,DC=local", root.Text)
            Dim staff = root.Nodes.Cast(Of UltraTreeNode).Single(Function(n) n.Text = "Staff")
            ' Setting Expanded loads the OU's user nodes.
            staff.Expanded = True
            ' The nodes are sorted by text since the directory's order is not fixed.
            Dim users = staff.Nodes.Cast(Of UltraTreeNode).OrderBy(Function(n) n.Text).ToList
            Assert.Equal({"Alice Able", "Bob Baker", "Carol Cole"}, users.Select(Function(n) n.Text))
            tree.SelectedNode = users(0)
            ' Selecting a node fills SelectedObject. Both attributes are joined into one string so
            ' a single assert checks them.
            Assert.Equal("alice|SMTP:alice@source.local", browser.SelectedObject.SamAccountName & "|" & browser.SelectedObject.PrimarySMTP)
        End Using
    End Sub
End Class
