' Presents an Active Directory tree in a user control. Each InitializeBrowser overload resets
' state through SetupControl, names the root node from the server's RootDSE, and loads the first
' level with AddTreeNodes, which queries through ADHelper.GetChildEntries. Container-like children
' get a cloned placeholder node, and AfterExpand replaces it with real children when the node is
' first opened. AfterSelect collects the selected directory objects through DoFill and
' FillSelection. It does this on the UI thread, or on the BwAddNodes worker when more than 50
' nodes are selected, then opens a DirectoryEntry for the selection and raises SelectionMade.
' _Authpackage, Mode, alAllowedObjectClasses and alExceptions are set by SetupControl and reused
' by every later expansion and fill.
Option Explicit On

Imports System.DirectoryServices
Imports System.IO
Imports Infragistics.Win.UltraWinTree

Public Class AdBrowser
    Inherits System.Windows.Forms.UserControl

    Dim imageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Holds the most recent selection. DoFill overwrites it for each iObject-tagged node, so after
    ''' a multi-select it is the last such node in the collection. When only the top node is
    ''' selected, it is a synthetic object of class "TOP".
    ''' </summary>
    Dim _SelectedObject As ADHelper.iObject = Nothing
    ''' <summary>
    ''' Bound to the selected object's path with the auth package credentials, and closed at the
    ''' start of the next AfterSelect.
    ''' </summary>
    Dim _selectedDirectoryObject As DirectoryEntry
    ''' <summary>
    ''' Relative names handed to GetChildEntries with every query; filled in SetupControl.
    ''' </summary>
    Dim alExceptions As ArrayList
    ''' <summary>
    ''' objectClass names handed to GetChildEntries; rebuilt from the chosen AllowedObjectTypes by
    ''' SetAllowedObjects.
    ''' </summary>
    Dim alAllowedObjectClasses As ArrayList

    ''' <summary>
    ''' Replaced on every AddTreeNodes call, so its Children dictionary only reflects the latest
    ''' query.
    ''' </summary>
    Private _adHelper As ADHelper
    Public Event SelectionMade()
    ''' <summary>
    ''' completedWorkAsync and startingworkasycn bracket the background fill: the second is raised
    ''' just before RunWorkerAsync, the first in RunWorkerCompleted.
    ''' </summary>
    Public Event completedWorkAsync()
    Public Event startingworkasycn()
    Public Event StatusMessage(ByVal Message As String)

    Public Event TreeViewDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Maps image keys to bitmaps. The keys looked up in AddTreeNodes and InitializeBrowser must
    ''' match those added in LoadImages.
    ''' </summary>
    Dim Images As Hashtable
    Private _Authpackage As ADBrowserAuthPackage

    ''' <summary>
    ''' Replaced by the tree's NewSelections on every AfterSelect and read by DoFill.
    ''' </summary>
    Public oSelectedNodesCollection As SelectedNodesCollection
    ''' <summary>
    ''' The iObjects accepted by DoFill for the current selection. It is rebuilt empty on each
    ''' AfterSelect.
    ''' </summary>
    Public MultiSelection As ArrayList

    ''' <summary>
    ''' Several names share values: OrganizationalUnit, OU and Container equal OnlyOUs (1), and
    ''' Recipient and UserAndContact equal OnlyMailEnabledUsers (2). Code that compares values
    ''' cannot tell aliases apart. The unnamed value 0 is handled by SetAllowedObjects as "all
    ''' classes".
    ''' </summary>
    Public Enum AllowedObjectTypes
        OnlyOUs = 1
        OnlyMailEnabledUsers = 2
        OnlyGroups = 3
        OnlyComputers = 4
        OnlyPublicFolders = 5
        OnlyContacts = 6
        OnlyAllUsers = 7
        OrganizationalUnit = OnlyOUs
        OU = OnlyOUs
        Container = OnlyOUs
        Recipient = OnlyMailEnabledUsers
        UserAndContact = OnlyMailEnabledUsers
    End Enum

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Images = New Hashtable

        ' Creating the collections here keeps them non-Nothing if tree events fire before
        ' InitializeBrowser.
        oSelectedNodesCollection = New SelectedNodesCollection
        alAllowedObjectClasses = New ArrayList
        alExceptions = New ArrayList
        DummyNode = New Infragistics.Win.UltraWinTree.UltraTreeNode
        ' This marker string identifies placeholder children; AfterExpand compares a lone child's
        ' Tag against it to decide whether to load.
        DummyNode.Tag = "6b68d5f9-cc41-4089-9fd2-35c02a68c33b"
    End Sub

    Private Function GetDomainName(ByVal Path As String, Optional ByVal AuthPackage As ADBrowserAuthPackage = Nothing) As String


        Dim rootDSE As DirectoryEntry
        Dim domainName As String = String.Empty


        Try
            If Not AuthPackage Is Nothing Then

                If Path.StartsWith("LDAP://") Then
                    Path = Path & ":" & AuthPackage.Port.ToString & "/RootDse"
                Else
                    Path = "LDAP://" & Path & ":" & AuthPackage.Port.ToString & "/RootDse"
                End If

                rootDSE = New DirectoryEntry(Path, AuthPackage.Domain + "\" + AuthPackage.UserName, AuthPackage.Password)
            Else
                If Path.StartsWith("LDAP://") Then
                    Path = String.Concat(Path, "/RootDse")
                Else
                    Path = "LDAP://" & Path & "/RootDse"
                End If

                rootDSE = New DirectoryEntry(Path)

            End If


            domainName = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(rootDSE, "defaultNamingContext", vbCr)
            rootDSE.Close()

        Catch e As Exception

        End Try
        Return domainName

    End Function

    ''' <summary>
    ''' Resets all per-browse state so the control can be reinitialised. Images must be recreated
    ''' before LoadImages, whose Hashtable.Add throws on duplicate keys. Mode and _Authpackage are
    ''' stored for later AfterExpand calls.
    ''' </summary>
    Private Sub SetupControl(ByVal Authpackage As ADBrowserAuthPackage, ByVal AllowedObjects As AllowedObjectTypes)


        Images = New Hashtable

        oSelectedNodesCollection = New SelectedNodesCollection
        alAllowedObjectClasses = New ArrayList
        alExceptions = New ArrayList

        treeview2.Nodes.Clear()
        Mode = AllowedObjects
        LoadImages()
        _Authpackage = Authpackage
        SetAllowedObjects(AllowedObjects)




        ' Each entry is an RDN of an infrastructure container, passed to GetChildEntries alongside
        ' the allowed classes on every query.
        With alExceptions
            .Add("OU=Domain Controllers")
            .Add("CN=Computers")
            .Add("CN=Microsoft Exchange Security Groups")
            .Add("CN=Microsoft Exchange System Objects")
            .Add("CN=ForeignSecurityPrincipals")
            .Add("CN=Infrastructure")
            .Add("CN=LostAndFound")
            .Add("CN=NTDS Quotas")
            .Add("CN=System")
            .Add("CN=Program Data")
        End With


    End Sub
    Public Sub InitializeBrowser(ByVal Authpackage As ADBrowserAuthPackage, ByVal AllowedObjects As AllowedObjectTypes, ByVal allowMultiSelection As Boolean)

        SetupControl(Authpackage, AllowedObjects)

        Dim rootNode As New Infragistics.Win.UltraWinTree.UltraTreeNode("ROOT", "Root")
        If Not Authpackage Is Nothing Then
            rootNode.Tag = "LDAP://" & Authpackage.ServerName
        Else
            rootNode.Tag = String.Empty
        End If
        rootNode.LeftImages.Add(Images("DOMAIN"))

        ' If() evaluates only the chosen branch, so Authpackage.ServerName is never touched when
        ' the package is Nothing.
        Dim domainName As Object = If(Authpackage Is Nothing, String.Empty, GetDomainName("LDAP://" & Authpackage.ServerName, Authpackage))

        If domainName <> "" Then rootNode.Text = CStr(domainName)
        treeview2.Nodes.Add(rootNode)
        ' The root has no children yet, so this expansion makes AfterExpand see a count of zero
        ' and load nothing. AddTreeNodes below fills the first level.
        treeview2.Nodes.Item(0).Expanded = True
        Try
            AddTreeNodes(rootNode, alAllowedObjectClasses, Authpackage, False, alExceptions, AllowedObjects)
        Catch ex As Exception
            ' The inner exception's text is used when present, otherwise the exception's own.
            Throw New Exception("An error occurred: " & If(ex.InnerException, ex).ToString)
        End Try

        ' Extended multi-select is only enabled for value 2, which includes the Recipient and
        ' UserAndContact aliases. It is not enabled for OnlyAllUsers, even though that value loads
        ' the same classes.
        If AllowedObjects = AllowedObjectTypes.OnlyMailEnabledUsers And allowMultiSelection = True Then
            treeview2.Override.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Extended
        End If

        DoDummyNode(rootNode)

    End Sub


    Private Sub DoDummyNode(ByVal parentNode As Infragistics.Win.UltraWinTree.UltraTreeNode)

    End Sub
    Dim DummyNode As Infragistics.Win.UltraWinTree.UltraTreeNode
    ''' <summary>
    ''' Roots the tree at an arbitrary StartingPath. A missing path or package, or a path that
    ''' cannot be bound, raises NotSupportedException. The caption still comes from the server's
    ''' RootDSE, not from StartingPath.
    ''' </summary>
    Public Sub InitializeBrowser(ByVal StartingPath As String, ByVal Authpackage As ADBrowserAuthPackage, ByVal AllowedObjects As AllowedObjectTypes, ByVal allowMultiSelection As Boolean)
        If StartingPath Is Nothing Then Throw New System.NotSupportedException
        If Authpackage Is Nothing Then Throw New System.NotSupportedException

        SetupControl(Authpackage, AllowedObjects)

        Dim rootNode As New Infragistics.Win.UltraWinTree.UltraTreeNode("ROOT", "Root")
        Dim domainName As Object

        If IsDirectoryEntryValid(StartingPath, Authpackage) Then
            rootNode.Tag = StartingPath

            rootNode.LeftImages.Add(Images("DOMAIN"))
            domainName = GetDomainName("LDAP://" & Authpackage.ServerName, Authpackage)

            If domainName <> "" Then rootNode.Text = CStr(domainName)
            treeview2.Nodes.Add(rootNode)
            AddTreeNodes(rootNode, alAllowedObjectClasses, Authpackage, False, alExceptions, AllowedObjects)
            treeview2.Nodes.Item(0).Expanded = True


            If AllowedObjects = AllowedObjectTypes.OnlyMailEnabledUsers And allowMultiSelection = True Then
                treeview2.Override.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Extended
            End If

            DoDummyNode(rootNode)

        Else
            Throw New System.NotSupportedException
        End If


    End Sub

    ''' <summary>
    ''' Every mode includes organizationalUnit, container and domainDNS so the hierarchy can still
    ''' be navigated down to the wanted leaves. OnlyMailEnabledUsers and OnlyAllUsers build
    ''' identical lists; they differ only in the mode value passed to GetChildEntries. A value
    ''' matching no case leaves the list empty.
    ''' </summary>
    Private Sub SetAllowedObjects(ByVal AllowedObjects As AllowedObjectTypes)
        alAllowedObjectClasses = New ArrayList
        Select Case AllowedObjects
            Case Is = 0
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("user")
                    .Add("builtinDomain")
                    .Add("domainDNS")
                    .Add("computer")
                    .Add("contact")
                    .Add("group")
                    .Add("publicFolder")
                    .Add("foreignSecurityPrincipal")
                End With
            Case Is = AllowedObjectTypes.OnlyOUs
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("domainDNS")
                End With
            Case Is = AllowedObjectTypes.OnlyComputers
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("computer")
                    .Add("domainDNS")
                End With
            Case Is = AllowedObjectTypes.OnlyContacts
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("contact")
                    .Add("domainDNS")
                End With
            Case Is = AllowedObjectTypes.OnlyGroups
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("group")
                    .Add("domainDNS")
                End With
            Case Is = AllowedObjectTypes.OnlyPublicFolders
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("publicFolder")
                    .Add("domainDNS")
                End With
            Case Is = AllowedObjectTypes.OnlyMailEnabledUsers, AllowedObjectTypes.OnlyAllUsers

                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("user")
                    .Add("builtinDomain")
                    .Add("domainDNS")
                End With
        End Select
    End Sub


    ''' <summary>
    ''' Constructing a DirectoryEntry does not contact the server. Reading Guid forces the bind, so
    ''' a bad path or bad credentials surface as an exception here and the result is False.
    ''' </summary>
    Private Function IsDirectoryEntryValid(ByVal Path As String, Optional ByVal Authpackage As ADBrowserAuthPackage = Nothing) As Boolean
        Dim DirObj As DirectoryEntry
        Dim result As Boolean = False
        Try
            If Not Authpackage Is Nothing Then
                DirObj = New DirectoryEntry(Path, Authpackage.Domain & "\" & Authpackage.UserName, Authpackage.Password)
            Else
                DirObj = New DirectoryEntry(Path)
            End If
            If DirObj Is Nothing Then Return result
            Try
                Dim PropGUID As Guid = DirObj.Guid
                DirObj.Close()

                result = True
            Catch ex As Exception

                Return result
            End Try

        Catch ex As Exception


            Return result
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Stored by SetupControl so that lazy loads in AfterExpand use the same filtering as the
    ''' initial load.
    ''' </summary>
    Dim Mode As AllowedObjectTypes
    Public ReadOnly Property SelectedObject() As ADHelper.iObject
        Get
            Return Me._SelectedObject
        End Get
    End Property
    Public ReadOnly Property SelectedDirectoryObject() As DirectoryEntry
        Get
            Return Me._selectedDirectoryObject
        End Get
    End Property
    ''' <summary>
    ''' Loads one level under node. The query path is node.Key when that is an LDAP path, otherwise
    ''' node.Tag. The root's key is "ROOT", so its Tag path is used; child nodes are keyed by the
    ''' Children dictionary key.
    ''' </summary>
    Private Sub AddTreeNodes(ByVal node As Infragistics.Win.UltraWinTree.UltraTreeNode, ByVal AllowedObject As ArrayList, ByVal AuthPackage As ADBrowserAuthPackage, ByVal showSystemObjects As Boolean, ByVal alexceptions As ArrayList, ByVal mode As AllowedObjectTypes)

        Cursor.Current = Cursors.WaitCursor
        ' Painting is suspended until EndUpdate, so the error path below also ends the update and
        ' restores the cursor before rethrowing.
        Me.treeview2.BeginUpdate()
        _adHelper = New ADHelper
        Try

            If node.Key.StartsWith("LDAP://") Then
                _adHelper.GetChildEntries(node.Key, AllowedObject, AuthPackage, alexceptions, mode)
            Else
                _adHelper.GetChildEntries(CType(node.Tag, String), AllowedObject, AuthPackage, alexceptions, mode)
            End If
        Catch ex As Exception
            Me.treeview2.EndUpdate()
            Cursor.Current = Cursors.Default
            Throw New Exception("Error connecting: " & If(ex.InnerException, ex).ToString)
        End Try

        ' Nodes are added in the dictionary's enumeration order.
        Dim items As IDictionaryEnumerator = _adHelper.Children.GetEnumerator
        Dim newNode As Infragistics.Win.UltraWinTree.UltraTreeNode
        Dim adObject As ADHelper.iObject
        Dim ArrayOfNodes As ArrayList = New ArrayList
        While items.MoveNext
            newNode = New Infragistics.Win.UltraWinTree.UltraTreeNode(CStr(items.Key))
            adObject = CType(items.Value, ADHelper.iObject)
            ' Objects named "SYSTEM" in any letter case are skipped, in addition to the exception
            ' list given to the query.
            If Not adObject.ObjectName.ToUpper().Equals("SYSTEM") Then
                newNode.Text = adObject.ObjectName
                newNode.Tag = items.Value
                Select Case adObject.ObjectClass
                    ' Container-like classes get a cloned placeholder child so the tree shows an
                    ' expander before their contents are loaded. Leaf classes get none.
                    ' publicFolder uses the container image without a placeholder, so it cannot be
                    ' expanded. A class with no case here, such as domainDNS, gets neither an
                    ' image nor a placeholder.
                    Case Is = "builtinDomain"
                        newNode.LeftImages.Add(Images("CONT"))
                        newNode.Nodes.Add(DummyNode.Clone())
                    Case Is = "organizationalUnit"
                        newNode.LeftImages.Add(Images("OU"))
                        newNode.Nodes.Add(DummyNode.Clone())
                    Case Is = "container"
                        newNode.LeftImages.Add(Images("CONT"))
                        newNode.Nodes.Add(DummyNode.Clone())
                    Case Is = "user"
                        newNode.LeftImages.Add(Images("USER"))
                    Case Is = "contact"
                        newNode.LeftImages.Add(Images("CONTACT"))
                    Case Is = "group"
                        newNode.LeftImages.Add(Images("GROUP"))
                    Case Is = "computer"
                        newNode.LeftImages.Add(Images("COMPUTER"))
                    Case Is = "publicFolder"
                        newNode.LeftImages.Add(Images("CONT"))
                    Case Is = "foreignSecurityPrincipal"
                        newNode.LeftImages.Add(Images("FOREIGNSECURITY"))
                End Select
                ArrayOfNodes.Add(newNode)
            End If
        End While
        Try
            ' Nodes are gathered first and added in one AddRange; an empty list skips the call.
            If ArrayOfNodes.Count <> 0 Then
                node.Nodes.AddRange(CType(ArrayOfNodes.ToArray(GetType(Infragistics.Win.UltraWinTree.UltraTreeNode)), Infragistics.Win.UltraWinTree.UltraTreeNode()))
            End If
        Catch ex As Exception

        End Try


        treeview2.EndUpdate()
        RaiseEvent StatusMessage(String.Empty)
        PB.Visible = False
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Lazy loading: when an OU is first expanded, its only child is the placeholder, so that child
    ''' is removed and the real children are queried. Later expansions find real children, or none
    ''' if the query returned nothing, and do not reload.
    ''' </summary>
    Private Sub treeview2_AfterExpand(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles treeview2.AfterExpand

        If e.TreeNode.Nodes.Count = 1 Then
            If e.TreeNode.Nodes.Item(0).Tag.ToString() = DummyNode.Tag Then
                e.TreeNode.Nodes.Clear()
                AddTreeNodes(e.TreeNode, alAllowedObjectClasses, _Authpackage, False, alExceptions, Mode)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Releases the previous DirectoryEntry, then processes the new selection either inline or on
    ''' the background worker.
    ''' </summary>
    Private Sub treeview2_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles treeview2.AfterSelect

        Me._SelectedObject = Nothing
        If Not _selectedDirectoryObject Is Nothing Then
            Try
                _selectedDirectoryObject.Close()
            Catch ex As Exception

            End Try
        End If


        MultiSelection = New ArrayList
        MultiSelection = New ArrayList


        oSelectedNodesCollection = e.NewSelections

        ' Example: 51 selected nodes take the worker path with PB.Maximum = 51. The tree stays in
        ' BeginUpdate until RunWorkerCompleted calls EndUpdate.
        If oSelectedNodesCollection.Count > 50 Then
            RaiseEvent startingworkasycn()
            Me.treeview2.BeginUpdate()
            Me.PB.Visible = True

            ' The busy animation is looked up beside the executable, then in the folder named by
            ' the TS_INST environment variable. If neither file exists, no animation plays but the
            ' fill still runs.
            If File.Exists(Application.StartupPath & "\TORRADORBusy.avi") Then
                srcani.FileName = Application.StartupPath & "\TORRADORBusy.avi"
                srcani.Visible = True
                srcani.Play()
            ElseIf File.Exists(System.Environment.GetEnvironmentVariable("TS_INST") & "\TORRADORBusy.avi") Then

                srcani.FileName = System.Environment.GetEnvironmentVariable("TS_INST") & "\TORRADORBusy.avi"
                srcani.Visible = True
                srcani.Play()

            End If
            RaiseEvent StatusMessage("Inspecting selections..")
            PB.Maximum = oSelectedNodesCollection.Count
            BwAddNodes.RunWorkerAsync()

        Else
            DoFill()


            ' The root's Tag is a String rather than an iObject, so DoFill skips it. A synthetic
            ' object is built from its caption and path instead.
            If e.NewSelections.Count = 1 AndAlso e.NewSelections(0) Is treeview2.TopNode Then
                ' In this case, the SelectedObject is the "ROOT" object.
                _SelectedObject = New ADHelper.iObject

                With _SelectedObject
                    .DN = e.NewSelections(0).Text
                    .ObjectPath = CType(e.NewSelections(0).Tag, String)
                    .DisplayName = .DN
                    .ObjectClass = "TOP"
                    .ObjectName = .DN
                End With

            End If
            RaiseEvent SelectionMade()

            ' A background fill rebuilds the entry in RunWorkerCompleted instead.
            Try
                ' When no iObject was selected or no auth package was given, this throws, the
                ' exception is swallowed and the field keeps its previous value.
                _selectedDirectoryObject = New DirectoryEntry(_SelectedObject.ObjectPath, _Authpackage.Domain + "\" + _Authpackage.UserName, _Authpackage.Password, _Authpackage.authenticationType)
            Catch ex As Exception

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Walks the selected nodes that carry an iObject. Users are filled once, since HasFilled marks
    ''' the iObject kept in the node's Tag, so reselecting reuses the data. A user whose lookup
    ''' returned nothing stays unfilled and is left out of MultiSelection; other classes are added
    ''' unfilled. Progress is reported with the node index, and only for users.
    ''' </summary>
    Private Sub DoFill(Optional ByVal worker As System.ComponentModel.BackgroundWorker = Nothing, Optional ByVal e As System.ComponentModel.DoWorkEventArgs = Nothing)


        Try

            For ncount As Integer = 0 To oSelectedNodesCollection.Count - 1
                If TypeOf oSelectedNodesCollection(ncount).Tag Is ADHelper.iObject Then
                    _SelectedObject = CType(oSelectedNodesCollection(ncount).Tag, ADHelper.iObject)

                    If Not _SelectedObject.HasFilled Then
                        If _SelectedObject.ObjectClass = "user" Then

                            FillSelection(_SelectedObject)
                            If Not worker Is Nothing Then
                                worker.ReportProgress(ncount)
                            End If
                        End If
                    End If

                    If _SelectedObject.HasFilled Then
                        MultiSelection.Add(_SelectedObject)
                    ElseIf Not _SelectedObject.ObjectClass = "user" Then
                        MultiSelection.Add(_SelectedObject)
                    End If

                End If
            Next

            Return

        Catch exx As Exception

            ' On the worker path, this rethrow reaches RunWorkerCompleted as e.Error.
            Throw exx

        End Try
    End Sub

    ''' <summary>
    ''' Reads user attributes through the shared helper. proxyAddresses comes back as one string and
    ''' is split on vbCr, the same separator passed to GetStringProp.
    ''' </summary>
    Private Sub FillSelection(ByVal adObject As ADHelper.iObject)

        Dim selected As System.DirectoryServices.DirectoryEntry = Nothing

        If adObject.ObjectClass = "user" Then




            selected = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.GetAdObject(adObject.ObjectPath, _Authpackage.Domain, _Authpackage.UserName, _Authpackage.Password, False, False, Nothing)
            If selected Is Nothing Then Exit Sub
            adObject.FirstName = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "givenName", vbCr)
            adObject.LastName = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "sn", vbCr)
            adObject.Office = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "physicalDeliveryOfficeName", vbCr)
            adObject.Description = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "description", vbCr)
            adObject.WebPage = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "wWWHomePage", vbCr)

            adObject.Street = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "streetAddress", vbCr)
            adObject.POBox = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "postOfficeBox", vbCr)
            adObject.City = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "l", vbCr)
            adObject.State = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "st", vbCr)
            adObject.ZipCode = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "postalCode", vbCr)
            adObject.Country = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "co", vbCr)

            adObject.UserAccountControl = CType(Ellerix.TORRADORCommon.EllerixADHelperClass.GetProp(selected, "userAccountControl", False), Integer)

            adObject.DN = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "distinguishedName", vbCr)
            adObject.Department = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "department", vbCr)

            adObject.SamAccountName = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "sAMAccountName", vbCr)
            adObject.SourceMailboxDN = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "homeMDB", vbCr)
            adObject.LegacyExchangeDN = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "legacyExchangeDN", vbCr)
            Dim tempstring As String
            Dim strarray() As String

            tempstring = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "proxyAddresses", vbCr)
            'proxyAddresses
            If Not tempstring Is Nothing AndAlso Not tempstring = "" Then
                strarray = tempstring.Split(CChar(vbCr))
                Dim memb As String
                For Each memb In strarray
                    Try
                        If Not memb = String.Empty Then
                            adObject.EmailAddresses.Add(memb)
                            ' The ordinal, case-sensitive check matches only upper-case "SMTP"
                            ' prefixes. Given "SMTP:a@x" and "smtp:b@x", PrimarySMTP becomes
                            ' "SMTP:a@x"; if several match, the last one wins.
                            If memb.StartsWith("SMTP", System.StringComparison.Ordinal) Then adObject.PrimarySMTP = memb
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
        End If

        adObject.HasDelegates = False

        ' publicDelegates can arrive as a single String or as an array, and both forms are
        ' appended to Delegates. Any other type only sets HasDelegates.
        Dim oDelegateObject As Object = Ellerix.TORRADORCommon.EllerixADHelperClass.GetProp(selected, "publicDelegates", False)
        If Not oDelegateObject Is Nothing Then

            Try
                adObject.HasDelegates = True
                If adObject.Delegates Is Nothing Then
                    adObject.Delegates = New ArrayList()
                End If

                If TypeOf oDelegateObject Is String Then
                    adObject.Delegates.Add(oDelegateObject)
                ElseIf TypeOf oDelegateObject Is System.Array Then
                    For Each s As String In CType(oDelegateObject, IEnumerable)

                        adObject.Delegates.Add(s)
                    Next
                End If
            Catch ex As Exception

            End Try
        End If
        adObject.Manager = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "manager", vbCr)
        adObject.HomeServer = Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(selected, "msExchHomeServerName", vbCr)

        ' Marks the object so DoFill will not query it again.
        adObject.HasFilled = True
        If Not selected Is Nothing Then
            Try : selected.Close() : Catch ex As Exception : End Try
        End If

    End Sub


    ''' <summary>
    ''' Loads the bitmaps under fixed keys. Hashtable.Add throws on a repeated key, so this relies
    ''' on SetupControl creating a fresh table first.
    ''' </summary>
    Private Sub LoadImages()

        Dim ContactImg As System.Drawing.Bitmap = My.Resources.contact

        Dim contImg As System.Drawing.Bitmap = My.Resources.cont

        Dim computerImg As System.Drawing.Bitmap = My.Resources.computer

        Dim groupImg As System.Drawing.Bitmap = My.Resources.group

        Dim userImg As System.Drawing.Bitmap = My.Resources.user

        Dim ouImg As System.Drawing.Bitmap = My.Resources.OU

        Dim domImg As System.Drawing.Bitmap = My.Resources.domain
        Dim FocImg As System.Drawing.Bitmap = My.Resources.FOREIGNSECURITY

        With Images
            .Add("COMPUTER", computerImg)
            .Add("CONT", contImg)
            .Add("CONTACT", ContactImg)
            .Add("GROUP", groupImg)
            .Add("USER", userImg)
            .Add("OU", ouImg)
            .Add("DOMAIN", domImg)
            .Add("FOREIGNSECURITY", FocImg)
        End With

    End Sub


    ''' <summary>
    ''' Runs DoFill on a worker thread. Progress is reported back through ReportProgress, which
    ''' raises ProgressChanged on the UI thread.
    ''' </summary>
    Private Sub BwAddNodes_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BwAddNodes.DoWork
        DoFill(CType(sender, System.ComponentModel.BackgroundWorker), e)
    End Sub

    ''' <summary>
    ''' The value is the node index rather than a percentage, measured against PB.Maximum, which was
    ''' set to the selection count. Out-of-range values are ignored.
    ''' </summary>
    Private Sub BwAddNodes_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BwAddNodes.ProgressChanged
        Try
            If Not e Is Nothing Then
                PB.Value = e.ProgressPercentage
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Hides the animation and progress bar and calls EndUpdate to balance the BeginUpdate from
    ''' AfterSelect. On error only the message is raised, and neither the DirectoryEntry nor
    ''' SelectionMade follows.
    ''' </summary>
    Private Sub BwAddNodes_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BwAddNodes.RunWorkerCompleted
        RaiseEvent completedWorkAsync()
        srcani.Visible = False
        srcani.Stop()
        treeview2.EndUpdate()
        PB.Visible = False
        If Not e.Error Is Nothing Then
            RaiseEvent StatusMessage(e.Error.Message)
            Exit Sub
        End If
        Try
            _selectedDirectoryObject = New DirectoryEntry(_SelectedObject.ObjectPath, _Authpackage.Domain + "\" + _Authpackage.UserName, _Authpackage.Password, _Authpackage.authenticationType)
        Catch ex As Exception

        End Try
        RaiseEvent SelectionMade()
    End Sub
    ''' <summary>
    ''' The double click is forwarded only when at least one node is selected.
    ''' </summary>
    Private Sub treeview2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeview2.DoubleClick

        If treeview2.SelectedNodes.Count = 0 Then Exit Sub
        RaiseEvent TreeViewDoubleClick(sender, e)


    End Sub
End Class
