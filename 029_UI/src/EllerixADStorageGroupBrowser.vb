' Lets a user pick an Exchange mailbox store from a tree built out of directory lookups, with the
' organization at the root, servers under it, storage groups under each server and stores under
' each group. Each node's Tag holds its data object, and the handlers choose what to do from that
' object's runtime type name. InitializeBrowser must run first: it queries the forest, draws the
' organization and server nodes, and saves the connection arguments that later lookups reuse.
' Deeper levels load lazily in TvSGMS_BeforeExpand, which swaps a placeholder child for real nodes
' the first time a node opens. Selecting a store node fills the Selected properties and enables
' CmdSelect, whose click may warn about a size limit before raising SelectionMade.
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper

Public Class EllerixADStorageGroupBrowser
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Connection arguments are saved by InitializeBrowser only after the organization lookup
    ''' succeeds, and BeforeExpand passes them unchanged to the storage group and store lookups, so
    ''' later expansions query the same domain controller with the same credentials.
    ''' </summary>
    Private pDomainController As String = String.Empty
    ''' <summary>
    ''' 389 is the standard LDAP port, matching the optional parameter default of InitializeBrowser.
    ''' </summary>
    Private pLdapPort As Integer = 389
    Private pDomain As String = String.Empty
    Private pUsername As String = String.Empty
    Private pPassword As String = String.Empty
    ''' <summary>
    ''' Server of the most recently selected store, set in AfterSelect from the store node's
    ''' grandparent; it stays Nothing until a store under a server node is chosen.
    ''' </summary>
    Public ReadOnly Property ExServerInfo() As EXServerInfo
        Get
            Return _ExServerInfo
        End Get
    End Property
    Public Property SelectedServer() As String
        Get
            Return oSelectedServer
        End Get
        Set(ByVal Value As String)
            oSelectedServer = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter ignores Nothing, so that assignment keeps the previous store; a non-null store
    ''' also updates Selection and overwrites SelectedStore with the store's bare Name.
    ''' </summary>
    Public Property SelectedMailboxStore() As EXStore
        Get
            Return _selectedMailboxStore
        End Get
        Set(ByVal Value As EXStore)
            If Not Value Is Nothing Then
                _selectedMailboxStore = Value
                Me.Selection = Value
                oSelectedStore = Value.Name
            End If

        End Set
    End Property

    Public Property SelectedGroup() As String
        Get
            Return oSelectedGroup
        End Get
        Set(ByVal Value As String)
            oSelectedGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds either a store node's display text, written while BeforeExpand builds store nodes, or
    ''' a bare store name, written through SelectedMailboxStore when a store is selected.
    ''' </summary>
    Public Property SelectedStore() As String
        Get
            Return oSelectedStore
        End Get
        Set(ByVal Value As String)
            oSelectedStore = Value
        End Set
    End Property

    ''' <summary>
    ''' Both events carry no arguments, so a handler reads the choice back through
    ''' SelectedMailboxStore, SelectedServer, SelectedGroup, SelectedStore and ExServerInfo.
    ''' </summary>
    Event SelectionMade()
    Event UserCanceled()

    Private oSelectedServer As String = String.Empty
    Private oSelectedGroup As String = String.Empty
    Private oSelectedStore As String = String.Empty

    ''' <summary>
    ''' Set together with _selectedMailboxStore by the SelectedMailboxStore setter.
    ''' </summary>
    Private Selection As EXStore


    ''' <summary>
    ''' Rebuilds the tree from scratch: the domain controller and credentials go to the organization
    ''' and server lookups, and TargetVersion decides which servers stay visible and expandable.
    ''' </summary>
    Public Sub InitializeBrowser(ByVal domainController As String, ByVal TargetVersion As String, Optional ByVal ldapPort As Integer = 389, Optional ByVal domain As String = "", Optional ByVal userName As String = "", Optional ByVal password As String = "")

        ' BeginUpdate suspends redraw while many nodes are added; every exit path below pairs it
        ' with EndUpdate and restores the cursor.
        Me.TvSGMS.BeginUpdate()
        Me.Cursor = Cursors.WaitCursor
        Try


            ' Exit Sub inside Try skips the EndUpdate and cursor reset after End Try, so they are
            ' repeated here.
            If domainController Is Nothing Then
                Me.TvSGMS.EndUpdate()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            ' Marks the template before any clone of it is made below; BeforeExpand recognizes an
            ' unloaded node by a first child whose Tag equals this key.
            DummyNode.Tag = DummyNodeKey

            ' The last argument is True only when TargetVersion is exactly " 365", leading space
            ' included, the same string matched by a Case further down.
            Dim orgInfo As EXOrgInfo = GetExchangeOrgInfoFromForest(domainController, ldapPort, domain, userName, password, IIf(TargetVersion = " 365", True, False))

            ' When no organization is found, the existing tree and the saved connection fields are
            ' left as they were.
            If Not IsNothing(orgInfo) Then

                Me.TvSGMS.Nodes.Clear()

                pDomainController = domainController
                pLdapPort = ldapPort
                pDomain = domain
                pUsername = userName
                pPassword = password

                ' The root's Tag holds the EXOrgInfo, and BeforeExpand does nothing for that type,
                ' so the root never loads lazily.
                Dim exOrgInfoNode As New Infragistics.Win.UltraWinTree.UltraTreeNode
                exOrgInfoNode.Text = orgInfo.Name & " (" & orgInfo.ExchangeVersionString & ")"
                exOrgInfoNode.Tag = orgInfo
                exOrgInfoNode.LeftImages.Add(1)
                Me.TvSGMS.Nodes.Add(exOrgInfoNode)


                ' Servers are fetched with the same connection arguments as the organization
                ' lookup.
                Dim lstServers As ArrayList = GetExchangeServers(orgInfo, domainController, ldapPort, domain, userName, password)

                If Not lstServers Is Nothing Then
                    Dim exSrvInfo As EXServerInfo
                    For Each exSrvInfo In lstServers

                        Dim exSrvInfoNode As New Infragistics.Win.UltraWinTree.UltraTreeNode
                        ' Attached through TopNode right after the tree was cleared and the org
                        ' node added as its only root.
                        Me.TvSGMS.TopNode.Nodes.Add(exSrvInfoNode)
                        exSrvInfoNode.LeftImages.Add(2)
                        exSrvInfoNode.Override.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.CheckOnExpand

                        ' A server missing its version, legacy DN or distinguished name gets a
                        ' label only, with no placeholder and no version filter, so it stays
                        ' visible but BeforeExpand never loads groups for it.
                        If String.IsNullOrEmpty(exSrvInfo.VersionInformation) OrElse String.IsNullOrEmpty(exSrvInfo.LegacyExchangeDN) OrElse String.IsNullOrEmpty(exSrvInfo.DistinguishedName) Then

                            ' The label falls back to the LDAP path when ServerName is empty; the
                            ' Tag is the EXServerInfo either way, which AfterSelect and
                            ' BeforeExpand rely on.
                            If String.IsNullOrEmpty(exSrvInfo.ServerName) Then
                                exSrvInfoNode.Text = exSrvInfo.LDAPPath
                                exSrvInfoNode.Tag = exSrvInfo
                            Else
                                exSrvInfoNode.Text = exSrvInfo.ServerName
                                exSrvInfoNode.Tag = exSrvInfo
                            End If


                        Else
                            If String.IsNullOrEmpty(exSrvInfo.ServerName) Then
                                exSrvInfoNode.Text = exSrvInfo.LDAPPath & " (" & exSrvInfo.VersionInformation & ")"
                                exSrvInfoNode.Tag = exSrvInfo
                            Else
                                exSrvInfoNode.Text = String.Format("{0} ({1})", exSrvInfo.ServerName, exSrvInfo.VersionInformation)
                                exSrvInfoNode.Tag = exSrvInfo
                            End If

                            ' Each Case gives a matching server one placeholder clone so it can be
                            ' expanded, while a non-matching server is dimmed, disabled and
                            ' hidden; an unlisted TargetVersion adds no placeholder and hides
                            ' nothing. Example: TargetVersion "2010" with servers A (2010) and B
                            ' (2007) shows A with a placeholder and hides B.
                            Select Case TargetVersion

                                Case "2000"
                                    If exSrvInfo.ServerIs2000() Then
                                        exSrvInfoNode.Nodes.Add(DummyNode.Clone())
                                    Else
                                        exSrvInfoNode.Override.NodeAppearance.AlphaLevel = 75
                                        exSrvInfoNode.Enabled = False
                                        exSrvInfoNode.Visible = False
                                    End If

                                Case "2003"

                                    If exSrvInfo.ServerIs2003() Then
                                        exSrvInfoNode.Nodes.Add(DummyNode.Clone())
                                    Else
                                        exSrvInfoNode.Override.NodeAppearance.AlphaLevel = 75
                                        exSrvInfoNode.Enabled = False
                                        exSrvInfoNode.Visible = False
                                    End If

                                Case "2007"

                                    If exSrvInfo.ServerIs2007() Then
                                        exSrvInfoNode.Nodes.Add(DummyNode.Clone())
                                    Else
                                        exSrvInfoNode.Override.NodeAppearance.AlphaLevel = 75
                                        exSrvInfoNode.Enabled = False
                                        exSrvInfoNode.Visible = False
                                    End If


                                Case "2010"

                                    If exSrvInfo.ServerIs2010() Then
                                        exSrvInfoNode.Nodes.Add(DummyNode.Clone())
                                    Else
                                        exSrvInfoNode.Override.NodeAppearance.AlphaLevel = 75
                                        exSrvInfoNode.Enabled = False
                                        exSrvInfoNode.Visible = False
                                    End If

                                ' "2013" and " 365" share the ServerIs2013 test.
                                Case "2013", " 365"

                                    If exSrvInfo.ServerIs2013() Then
                                        exSrvInfoNode.Nodes.Add(DummyNode.Clone())
                                    Else
                                        exSrvInfoNode.Override.NodeAppearance.AlphaLevel = 75
                                        exSrvInfoNode.Enabled = False
                                        exSrvInfoNode.Visible = False
                                    End If

                                Case "2016"

                                    If exSrvInfo.ServerIs2016() Then
                                        exSrvInfoNode.Nodes.Add(DummyNode.Clone())
                                    Else
                                        exSrvInfoNode.Override.NodeAppearance.AlphaLevel = 75
                                        exSrvInfoNode.Enabled = False
                                        exSrvInfoNode.Visible = False
                                    End If


                                Case "2019"

                                    If exSrvInfo.ServerIs2019() Then
                                        exSrvInfoNode.Nodes.Add(DummyNode.Clone())
                                    Else
                                        exSrvInfoNode.Override.NodeAppearance.AlphaLevel = 75
                                        exSrvInfoNode.Enabled = False
                                        exSrvInfoNode.Visible = False
                                    End If


                            End Select

                        End If

                    Next
                End If
            End If
        Catch x As Exception
            ' Restores redraw and the cursor before passing the exception to the caller, since the
            ' statements after End Try do not run on this path.
            Me.TvSGMS.EndUpdate()
            Me.Cursor = Cursors.Default
            Throw x
        End Try

        Me.TvSGMS.EndUpdate()
        Me.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Backing field for SelectedMailboxStore; CmdSelect_Click reads it directly to decide whether
    ''' a store has been chosen.
    ''' </summary>
    Private _selectedMailboxStore As EXStore

    Private _ExServerInfo As EXServerInfo = Nothing

#Region " Lazy Loading Storage Groups and Mailbox Stores using Infragistic's TreeView routines"
    
    ''' <summary>
    ''' Template for placeholder children; its clones give unloaded server and storage group nodes a
    ''' child so they can be expanded.
    ''' </summary>
    Private DummyNode As New Infragistics.Win.UltraWinTree.UltraTreeNode
    ''' <summary>
    ''' Compared as an opaque marker string, never parsed.
    ''' </summary>
    Private Const DummyNodeKey As String = "10a55507-d775-4978-b3f0-4856761ef745"
    
    Private Sub TvSGMS_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TvSGMS.AfterSelect
        Me.Cursor = Cursors.WaitCursor
        Me.TvSGMS.BeginUpdate()
        Try

            ' Only a single selected store node enables CmdSelect; no selection, several
            ' selections or any other node type disable it.
            If e.NewSelections.Count = 1 Then

                ' A store node's parent is its storage group node and its grandparent is its
                ' server node, as built by BeforeExpand.
                If TypeName(e.NewSelections(0).Tag) = "EXStore" Then
                    Me.CmdSelect.Enabled = True
                    Me.SelectedMailboxStore = CType(e.NewSelections(0).Tag, EXStore)

                    Dim storageGroup As EXStorageGroup = Nothing
                    If TypeName(e.NewSelections(0).Parent.Tag) = "EXStorageGroup" Then
                        storageGroup = CType(e.NewSelections(0).Parent.Tag, EXStorageGroup)
                    End If

                    ' If the grandparent is not a server node, _ExServerInfo keeps the value from
                    ' an earlier selection.
                    If TypeName(e.NewSelections(0).Parent.Parent.Tag) = "EXServerInfo" Then
                        Me._ExServerInfo = CType(e.NewSelections(0).Parent.Parent.Tag, EXServerInfo)
                    End If

                    Me.SelectedGroup = storageGroup.StorageGroupName
                    Me.SelectedServer = _ExServerInfo.ServerName
                Else
                    Me.CmdSelect.Enabled = False
                End If

            Else
                Me.CmdSelect.Enabled = False
            End If

        Catch x As Exception
            ' On error the Select button stays disabled and the exception text is shown instead of
            ' being rethrown.
            Me.TvSGMS.EndUpdate()
            Me.Cursor = Cursors.Default
            Me.CmdSelect.Enabled = False
            MsgBox(x.ToString, MsgBoxStyle.Exclamation, "Error")

        End Try
        Me.TvSGMS.EndUpdate()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' A node whose first child has a String Tag equal to DummyNodeKey has never been opened, so
    ''' that placeholder is replaced with children fetched now. Later expansions find a data object
    ''' in the first child's Tag and skip the lookup. Example: the first expansion of a server
    ''' fetches its storage groups, and collapsing then expanding again makes no call.
    ''' </summary>
    Private Sub TvSGMS_BeforeExpand(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.CancelableNodeEventArgs) Handles TvSGMS.BeforeExpand
        ' If there is only one child node and that child node is the dummy node, then
        ' we have not already expanded this node.
        Me.Cursor = Cursors.WaitCursor
        Me.TvSGMS.BeginUpdate()
        Try


            If Not e.TreeNode.Tag Is Nothing Then

                ' The organization root needs no loading, since its server children were created
                ' in InitializeBrowser.
                If TypeName(e.TreeNode.Tag) = "EXOrgInfo" Then

                ElseIf TypeName(e.TreeNode.Tag) = "EXServerInfo" Then

                    ' Records the node's label, which may include the version in parentheses
                    ' rather than only the server name.
                    SelectedServer = e.TreeNode.Text
                    ' Load Storage Groups

                    If e.TreeNode.Nodes.Count <> 0 AndAlso TypeName(e.TreeNode.Nodes(0).Tag) = "String" Then
                        If e.TreeNode.Nodes(0).Tag = DummyNodeKey Then
                            ' Tag is typed Object here, so the ServerIs calls are late-bound; the
                            ' flag is True for 2010, 2013, 2016 and 2019 servers and goes to the
                            ' lookup with the saved connection fields.
                            Dim oSGs As ArrayList = GetExchangeStorageGroups(e.TreeNode.Tag, pDomainController, pLdapPort, pDomain, pUsername, pPassword, (e.TreeNode.Tag.ServerIs2010 OrElse e.TreeNode.Tag.ServerIs2013 OrElse e.TreeNode.Tag.ServerIs2016 OrElse e.TreeNode.Tag.ServerIs2019))

                            ' Remove the "dummy".
                            e.TreeNode.Nodes.Clear()
                            ' A Nothing result leaves the server with no children once the
                            ' placeholder is cleared, so the next expansion fails the Count check
                            ' and does not reload.
                            If Not IsNothing(oSGs) Then
                                Dim oSG As EXStorageGroup
                                For Each oSG In oSGs
                                    Dim SGNode As New Infragistics.Win.UltraWinTree.UltraTreeNode
                                    SGNode.Tag = oSG
                                    SGNode.LeftImages.Add(0)
                                    SGNode.Text = oSG.StorageGroupName
                                    SelectedGroup = oSG.StorageGroupName
                                    ' Each group gets its own placeholder so its stores load only
                                    ' when that group is opened.
                                    SGNode.Nodes.Add(DummyNode.Clone)
                                    e.TreeNode.Nodes.Add(SGNode)
                                Next
                            End If
                        End If
                    End If

                    ' Load Mailbox stores
                ElseIf TypeName(e.TreeNode.Tag) = "EXStorageGroup" Then

                    If e.TreeNode.Nodes.Count <> 0 Then

                        If TypeName(e.TreeNode.Nodes(0).Tag) = "String" Then
                            If e.TreeNode.Nodes(0).Tag = DummyNodeKey Then
                                ' The parent is the server node, because group nodes are only
                                ' created under server nodes above; its ServerIs results form the
                                ' same version flag used for group loading.
                                Dim oMBDBs As ArrayList = GetExchangeStores(e.TreeNode.Tag, pDomainController, pLdapPort, pDomain, pUsername, pPassword, e.TreeNode.Parent.Tag.ServerIs2010 Or e.TreeNode.Parent.Tag.ServerIs2013 Or e.TreeNode.Parent.Tag.ServerIs2016() Or e.TreeNode.Parent.Tag.ServerIs2019)

                                ' Remove the "dummy".
                                e.TreeNode.Nodes.Clear()
                                If Not (IsNothing(oMBDBs)) Then

                                    Dim oMBDB As EXStore
                                    For Each oMBDB In oMBDBs
                                        Dim DBNode As New Infragistics.Win.UltraWinTree.UltraTreeNode
                                        DBNode.Tag = oMBDB
                                        DBNode.LeftImages.Add(4)
                                        ' A mounted store shows its limit in megabytes as KB /
                                        ' 1024 with floating division, so 1536 gives "1.5Mb" and
                                        ' 2097152 gives "2048Mb"; a zero limit is labelled as
                                        ' none, and offline stores show "(Dismounted)".
                                        If Not (oMBDB.DatabaseOffline) Then

                                            If oMBDB.ProhibitSendAndReceiveLimitKB <> 0 Then
                                                DBNode.Text = oMBDB.Name & " (Prohibit Send And Receive Limit: " + (oMBDB.ProhibitSendAndReceiveLimitKB / 1024).ToString + "Mb)"
                                            Else
                                                DBNode.Text = oMBDB.Name & " (No Prohibit Send And Receive Limit)"
                                            End If

                                        Else
                                            DBNode.Text = oMBDB.Name & " (Dismounted)"
                                        End If
                                        SelectedStore = DBNode.Text
                                        e.TreeNode.Nodes.Add(DBNode)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch x As Exception
            ' Errors are shown in a message box rather than passed to the caller.
            Me.TvSGMS.EndUpdate()
            MsgBox(x.ToString, MsgBoxStyle.Exclamation, "error")
            Me.Cursor = Cursors.Default
        End Try
        Me.TvSGMS.EndUpdate()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Does nothing until a store has been selected; a nonzero limit triggers a Yes/No warning in
    ''' megabytes, and SelectionMade is raised only on Yes or when there is no limit.
    ''' </summary>
    Private Sub CmdSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSelect.Click
        Try

            If Not _selectedMailboxStore Is Nothing Then

                If _selectedMailboxStore.ProhibitSendAndReceiveLimitKB <> 0 Then

                    If MsgBox("Note: The selected mailbox store " & _selectedMailboxStore.Name & " has a Prohibit Send and Receive limit of " & (_selectedMailboxStore.ProhibitSendAndReceiveLimitKB / 1024).ToString & "Mb. Make sure the largest mailbox in this batch targeted to this mailbox database does not exceed this limit to prevent items being migrated from being rejected by the target server. It's recomended that you disable these limits during the migration." & vbCrLf & vbCrLf & "Are you sure you want to continue and select this database?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Database limit") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If

                RaiseEvent SelectionMade()
            End If

        Catch x As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Raises UserCanceled without changing any selection state.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Try
            RaiseEvent UserCanceled()
        Catch x As Exception

        End Try
    End Sub
#End Region
    Private Sub TvSGMS_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TvSGMS.DoubleClick

    End Sub
End Class
