''' <summary>
''' A modal dialog for choosing one or more Active Directory objects through the embedded AdBrowser1
''' control. The caller sets the public settings (auth package, allowed object types,
''' multi-selection, container selection, title) before showing the form, and Load passes them to
''' the browser. Browser events then enable or disable the two buttons and keep LblSelection up to
''' date. The Select button checks the selection against the container rule, fills SelectedObjectDN,
''' DN and, in multi mode, SelectedRecipients, and then sets DialogResult to OK. The caller should
''' read the results only after an OK result.
''' </summary>
Public Class FormBrowseAD
    ''' <summary>
    ''' Handed unchanged to InitializeBrowser; it stays Nothing unless the caller assigns
    ''' AuthPackage before Load.
    ''' </summary>
    Dim oAuthPackage As Ellerix.TORRADORAdBrowser.ADBrowserAuthPackage = Nothing

    ''' <summary>
    ''' When empty, Load calls the InitializeBrowser overload that takes no starting path.
    ''' </summary>
    Dim StartingPath As String = String.Empty
    Dim oAllowedObjectTypes As Ellerix.TORRADORAdBrowser.AdBrowser.AllowedObjectTypes
    ''' <summary>
    ''' Set at the end of the first Load, even when initialization threw, so the browser is
    ''' initialized at most once per form instance.
    ''' </summary>
    Dim FormInitialized As Boolean = False

    ''' <summary>
    ''' Stays Nothing until a Select click passes every check and reaches ReturnSelected.
    ''' </summary>
    Dim oSelectedObjectDN As String
    Dim oAllowContainerSelection As Boolean = False
    Dim _DialogTitle As String = String.Empty
    Dim oAllowMultiSelection As Boolean = False

    ''' <summary>
    ''' Of these profile fields, the form's own code writes only oDN, through DN in ReturnSelected;
    ''' the others hold only what the caller assigns.
    ''' </summary>
    Private oDisplayName As String = String.Empty
    Private oFirstName As String = String.Empty
    Private oLastName As String = String.Empty
    Private oHomeServer As String = String.Empty
    Private oHasDelegates As Boolean = False
    Private oDepartment As String = String.Empty
    Private oManager As String = String.Empty
    Private oOffice As String = String.Empty
    Private oDN As String = String.Empty

    ''' <summary>
    ''' In multi mode this is replaced by the browser's own MultiSelection list; an ArrayList
    ''' assignment shares the reference and does not copy it.
    ''' </summary>
    Private oSelectedRecipients As New ArrayList
    Property DialogTitle() As String
        Get
            Return _DialogTitle
        End Get
        Set(ByVal Value As String)
            _DialogTitle = Value
        End Set
    End Property
    Public Property DisplayName() As String
        Get
            Return oDisplayName
        End Get
        Set(ByVal Value As String)
            oDisplayName = Value
        End Set
    End Property
    Public Property FirstName() As String
        Get
            Return oFirstName
        End Get
        Set(ByVal Value As String)
            oFirstName = Value
        End Set
    End Property
    Public Property LastName() As String
        Get
            Return oLastName
        End Get
        Set(ByVal Value As String)
            oLastName = Value
        End Set
    End Property
    Public Property HomeServer() As String
        Get
            Return oHomeServer
        End Get
        Set(ByVal Value As String)
            oHomeServer = Value
        End Set
    End Property
    Public Property HasDelegates() As Boolean
        Get
            Return oHasDelegates
        End Get
        Set(ByVal Value As Boolean)
            oHasDelegates = Value
        End Set
    End Property
    Public Property Department() As String
        Get
            Return oDepartment
        End Get
        Set(ByVal Value As String)
            oDepartment = Value
        End Set
    End Property
    Public Property Manager() As String
        Get
            Return oManager
        End Get
        Set(ByVal Value As String)
            oManager = Value
        End Set
    End Property
    Public Property Office() As String
        Get
            Return oOffice
        End Get
        Set(ByVal Value As String)
            oOffice = Value
        End Set
    End Property
    Public Property DN() As String
        Get
            Return oDN
        End Get
        Set(ByVal Value As String)
            oDN = Value
        End Set
    End Property
    'Specifies if AD Container objects are selectables.  Containers are OrgUnits, Buildints and Containers.
    Public Property AllowContainerSelection() As Boolean
        Get
            Return oAllowContainerSelection
        End Get
        Set(ByVal Value As Boolean)
            oAllowContainerSelection = Value
        End Set
    End Property

    'Specifies the object classes that should appear in the AD browser listview.  Container objects (OrgUnits, containers and builtin are always listet
    '(see setting above
    Public Property AllowedObjectTypes() As Ellerix.TORRADORAdBrowser.AdBrowser.AllowedObjectTypes
        Get
            Return oAllowedObjectTypes
        End Get
        Set(ByVal Value As Ellerix.TORRADORAdBrowser.AdBrowser.AllowedObjectTypes)

            oAllowedObjectTypes = Value
        End Set
    End Property
    Public Property AuthPackage() As Ellerix.TORRADORAdBrowser.ADBrowserAuthPackage
        Get
            Return oAuthPackage
        End Get
        Set(ByVal Value As Ellerix.TORRADORAdBrowser.ADBrowserAuthPackage)
            oAuthPackage = Value
        End Set
    End Property

    'This can be filled by the browser form after the window has been closed (with Ok)

    Public Property SelectedObjectDN() As String
        Get
            Return oSelectedObjectDN
        End Get
        Set(ByVal Value As String)
            oSelectedObjectDN = Value
        End Set
    End Property
    'this can be filled by the browser form after the window has been closed (with Ok) - in case of multiselection
    Public Property SelectedRecipients() As ArrayList
        Get
            Return oSelectedRecipients
        End Get
        Set(ByVal Value As ArrayList)
            oSelectedRecipients = Value
        End Set
    End Property

    'Allow to select more than one object
    Public Property AllowMultiSelection() As Boolean
        Get
            Return oAllowMultiSelection
        End Get
        Set(ByVal value As Boolean)
            oAllowMultiSelection = value
        End Set
    End Property



    Private Sub FormBrowseAD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window icon is swapped only when My.Application.IsOem is true; otherwise the
        ' designer icon stays.
        If My.Application.IsOem Then
            Me.Icon = My.Resources.NP_32x32
        End If

        If Not FormInitialized Then
            Try
                ' A non-empty StartingPath chooses the overload that opens the browser at that
                ' path.
                If StartingPath <> "" Then
                    AdBrowser1.InitializeBrowser(StartingPath, AuthPackage, AllowedObjectTypes, AllowMultiSelection)
                Else
                    AdBrowser1.InitializeBrowser(AuthPackage, AllowedObjectTypes, AllowMultiSelection)
                End If
                ' An empty title keeps the caption set in the designer.
                If _DialogTitle <> String.Empty Then
                    Me.Text = _DialogTitle
                End If
            Catch oex As Exception
                ' The full exception text is shown, and DialogResult is set to Cancel so that a
                ' ShowDialog caller gets Cancel back instead of a half-initialized browser.
                MsgBox(oex.ToString)
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End Try
            FormInitialized = True
        End If
    End Sub
    ''' <summary>
    ''' Undoes the handler for startingworkasycn: both buttons come back once the browser's
    ''' background work finishes.
    ''' </summary>
    Private Sub AdBrowser1_completedWorkAsync() Handles AdBrowser1.completedWorkAsync
        CmdCancel.Enabled = True
        CmdSelect.Enabled = True
    End Sub

    Private Sub AdBrowser1_SelectionMade() Handles AdBrowser1.SelectionMade
        'Called when an item has been selected in the browser - need to update the label 
        If Not oAllowMultiSelection Then
            If AdBrowser1.SelectedObject Is Nothing Then
                CmdSelect.Enabled = False
                Exit Sub
            End If
        End If

        With AdBrowser1.SelectedObject

            If oAllowMultiSelection = False Then   'Display Object Name (Class) in Label
                LblSelection.Text = .ObjectName & " (" & .ObjectClass & ")"
            Else    'Display Number of Objects selected in label
                ' A one-item multi-selection is labelled like single mode, for example "Sales
                ' (organizationalUnit)". Three items give "3  items selected".
                If AdBrowser1.MultiSelection.Count = 1 Then
                    LblSelection.Text = .ObjectName & " (" & .ObjectClass & ")"
                Else
                    LblSelection.Text = AdBrowser1.MultiSelection.Count & "  items selected"
                End If
            End If
        End With
        CmdSelect.Enabled = True
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' If the object has no DN, SelectedObjectDN is derived from ObjectPath through ExtractDN with
    ''' three empty extra arguments. DN always takes Sel.DN as it is, so DN can be empty while
    ''' SelectedObjectDN is not.
    ''' </summary>
    Private Sub ReturnSelected(ByVal Sel As Ellerix.TORRADORAdBrowser.ADHelper.iObject)

        If Sel.DN = String.Empty Then
            SelectedObjectDN = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.ExtractDN(Sel.ObjectPath, "", "", "")
        Else
            SelectedObjectDN = Sel.DN
        End If
        DN = Sel.DN
    End Sub
    Private Sub CmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSelect.Click
        'Use the Multiselection collection in the AdBrowser1 object in case of multiselection
        If oAllowMultiSelection = False Then
            If AdBrowser1.SelectedObject Is Nothing Then
                Beep()
                Exit Sub
            End If

            With AdBrowser1.SelectedObject
                ' The classes organizationalUnit, container, builtinDomain and Top are rejected
                ' with a beep unless AllowContainerSelection is set. Exit Sub leaves DialogResult
                ' unset, so the dialog stays open. Any other class passes.
                Select Case .ObjectClass
                    Case "organizationalUnit"
                        If AllowContainerSelection = False Then
                            Beep()
                            Exit Sub
                        End If
                    Case "container"
                        If AllowContainerSelection = False Then
                            Beep()
                            Exit Sub
                        End If
                    Case "builtinDomain"
                        If AllowContainerSelection = False Then
                            Beep()
                            Exit Sub
                        End If
                    Case "Top"
                        If AllowContainerSelection = False Then
                            Beep()
                            Exit Sub
                        End If
                End Select
            End With
            ReturnSelected(AdBrowser1.SelectedObject)
        Else    'multiselection
            ' An empty multi-selection beeps and keeps the dialog open.
            If AdBrowser1.MultiSelection.Count = 0 Then
                Beep()
                Exit Sub
            End If
            'Check that no Container has been selected if it is not allowed
            'Transfer the selection to the property SelectedRecipients
            SelectedRecipients = AdBrowser1.MultiSelection

            Dim selectedObject As New Ellerix.TORRADORAdBrowser.ADHelper.iObject
            Dim i As Integer = 0

            ' Each non-Nothing entry is checked, and the first disallowed container aborts the
            ' whole selection. This loop checks three classes, not Top.
            For i = 0 To SelectedRecipients.Count - 1
                selectedObject = SelectedRecipients(i)
                If Not IsNothing(selectedObject) Then
                    Select Case selectedObject.ObjectClass
                        Case "organizationalUnit"
                            If AllowContainerSelection = False Then
                                Beep()
                                Exit Sub
                            End If
                        Case "container"
                            If AllowContainerSelection = False Then
                                Beep()
                                Exit Sub
                            End If
                        Case "builtinDomain"
                            If AllowContainerSelection = False Then
                                Beep()
                                Exit Sub
                            End If
                    End Select
                End If
            Next
            ' selectedObject holds the last list entry after the loop, so in multi mode
            ' SelectedObjectDN and DN describe only that last entry.
            ReturnSelected(selectedObject)
        End If

        ' Reached only when every check passed; on a modal form this closes the dialog with OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub AdBrowser1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdBrowser1.Click
        ' Any click inside the browser enables Select, even before SelectionMade fires. The click
        ' handler then does its own validation.
        CmdSelect.Enabled = True
    End Sub


    Private Sub AdBrowser1_startingworkasycn() Handles AdBrowser1.startingworkasycn
        ' Both buttons are disabled while the browser works in the background, so the user cannot
        ' select or cancel in the middle of a load.
        CmdCancel.Enabled = False
        CmdSelect.Enabled = False
    End Sub

    Private Sub AdBrowser1_StatusMessage(ByVal Message As String) Handles AdBrowser1.StatusMessage
        ' Status messages overwrite the selection label. Refresh repaints it at once instead of
        ' waiting for the next paint message.
        LblSelection.Text = Message
        LblSelection.Refresh()
    End Sub
    Private Sub AdBrowser1_TreeViewDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdBrowser1.TreeViewDoubleClick
        ' A double-click in the tree goes through the Select button's handler, so it runs the same
        ' checks. PerformClick raises Click only when the button can be selected, so a disabled
        ' Select button ignores the double-click.
        CmdSelect.PerformClick()
    End Sub


End Class
