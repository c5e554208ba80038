Imports PowershellScriptExcecutor.Encryption
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.IO
Imports PowershellScriptExcecutor

''' <summary>
''' Lets a user pick one event from a fixed list in a combo box, unlock editing through a request
''' the host handles, and edit the selected event's script in a separate editor. The event list is
''' defined at design time through a collection editor. On Load it is overlaid with events read from
''' an encrypted binary file, whose header identifier must match ScriptPackageIdentifier. Unlocking
''' raises UnlockRequested, and its handlers return success and a scripting level by reference. That
''' level decides which events may be edited. After a successful edit the whole list is saved back
''' to the same file and ScriptChanged is raised.
''' </summary>
<DefaultEvent("UnlockRequested")>
Public Class ctlScriptPicker
    Inherits UserControl

    Public Overrides Property Site As ISite
        Get
            Return MyBase.Site
        End Get
        Set(ByVal value As ISite)
            MyBase.Site = value
        End Set
    End Property

#Region "Private Members"
    ''' <summary>
    ''' Design-time collection editor for DesignerEventsList; overriding CreateNewItemTypes makes
    ''' the Add button create ScriptEvent items only.
    ''' </summary>
    Private Class ScriptEventsEditor

        Inherits CollectionEditor

        Private Shared supportedTypes() As Type = New Type() {GetType(ScriptEvent)}

        Public Sub New(ByVal type As Type)
            MyBase.New(type)
        End Sub

        Protected Overrides Function CreateNewItemTypes() As Type()
            Return supportedTypes
        End Function

    End Class

    ''' <summary>
    ''' Backing list for both the combo box and the persisted file; LoadScripts replaces its items
    ''' in place, so the bound instance stays the same.
    ''' </summary>
    Private WithEvents _eventList As New System.ComponentModel.BindingList(Of ScriptEvent)
    ''' <summary>
    ''' Held as Object but used only as a Boolean; it is True only between a successful unlock and
    ''' the next lock.
    ''' </summary>
    Private _unlocked As Object = False
    ''' <summary>
    ''' Filled by UnlockRequested handlers through ByRef and compared against each event's
    ''' MinimumScriptLevel; locking does not reset it.
    ''' </summary>
    Private _scriptLevel As ScriptingLevels
    Private _scriptingStorageFileName As String = "EventScripts.dat"
    ''' <summary>
    ''' Full path shared by LoadScripts and SaveScripts; LoadScripts always fills it, so after Load
    ''' a save goes to the file that was read.
    ''' </summary>
    Private _scriptingStorageFilePath As String = ""
    Private _ScriptPackageIdentifier As String
#End Region

#Region "Delegates"
    Public Delegate Sub LockedEventHandler()
    ''' <summary>
    ''' Handlers set Success to True to unlock and set ScriptingLevel to the granted level, both by
    ''' reference.
    ''' </summary>
    Public Delegate Sub UnlockRequestedEventHandler(ByRef Success As Boolean, ByRef ScriptingLevel As ScriptingLevels)
    Public Delegate Sub ScriptChangedEventHandler(ByVal ScriptName As String)
    Public Event UnlockRequested As UnlockRequestedEventHandler
    Public Event ScriptChanged As ScriptChangedEventHandler
    Public Event Locked As LockedEventHandler
#End Region

#Region "Constructor"
    Sub New()
        ' Initialise the controls.
        InitializeComponent()
    End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' Keeps the description label 26 pixels from the right edge, the edit button just left of it,
    ''' and the combo stretched to 28 pixels short of the right edge.
    ''' </summary>
    Private Sub ctlScriptPicker_Layout(ByVal sender As Object, ByVal e As LayoutEventArgs) Handles Me.Layout

        lblDescription.Left = Me.Width - 26
        btnCreateEditScript.Left = lblDescription.Left - btnCreateEditScript.Width
        cboEvent.Width = Me.Width - cboEvent.Left - 28

    End Sub

    ''' <summary>
    ''' Loads before binding so the first display already shows file contents; passing the current
    ''' path means a PersistedStorageFileLocation set before Load is used, otherwise the default
    ''' location.
    ''' </summary>
    Private Sub ctlScriptPicker_Load(sender As Object, e As EventArgs) Handles Me.Load

        LoadScripts(_scriptingStorageFilePath)
        cboEvent.DataSource = _eventList

    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Resets every event to not configured with an empty script in memory only; nothing reaches
    ''' disk until SaveScripts runs.
    ''' </summary>
    Public Sub ClearScripts()

        If Not Me.DesignMode Then

            For Each oEvent As ScriptEvent In _eventList

                ' Nothing on the nullable flag leaves HasValue False, which the Format handler
                ' shows as "Not configured".
                oEvent.EventEnabled = Nothing
                oEvent.EventScript = ""

            Next

            ' Rebind the events
            cboEvent.DataSource = Nothing
            cboEvent.DataSource = _eventList

        End If

    End Sub

    ''' <summary>
    ''' Writes the layout LoadScripts reads: a length-prefixed identifier string, an Int32 count,
    ''' then per event an Int32 byte length followed by that many TripleDES-encrypted bytes of
    ''' ScriptEvent.ToBytes. FileMode.Create truncates any existing file.
    ''' </summary>
    Public Sub SaveScripts()
        If Not Me.DesignMode Then


            Dim DirLocation As System.String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Application.CompanyName & "\" & Application.ProductName)
            Dim FileLocation As System.String = Path.Combine(DirLocation, PersistedStorageFilename)
            ' The default folder is created even when a custom path is set; the custom path's
            ' folder is not created.
            If Not Directory.Exists(DirLocation) Then Directory.CreateDirectory(DirLocation)

            If Not String.IsNullOrEmpty(_scriptingStorageFilePath) Then FileLocation = _scriptingStorageFilePath

            Using BinaryWriter As New BinaryWriter(New FileStream(FileLocation, FileMode.Create))
                ' A Nothing identifier is written as an empty string, matching how LoadScripts
                ' compares it.
                BinaryWriter.Write(If(ScriptPackageIdentifier, ""))
                BinaryWriter.Write(_eventList.Count)

                For Each oEvent In _eventList
                    Dim unencryptedData As Data = New Data(oEvent.ToBytes())
                    ' Each event is encrypted separately with the same fixed key built from a
                    ' Guid, so LoadScripts must use the same provider and key.
                    Dim encryptedData As Data = (New Symmetric(Symmetric.Provider.TripleDES, True)).Encrypt(unencryptedData, New Data((New Guid("00000000-0000-0000-0000-000000000000")).ToByteArray()))
                    BinaryWriter.Write(encryptedData.Bytes.Length)
                    BinaryWriter.Write(encryptedData.Bytes)
                Next
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Uses the argument if non-empty, else
    ''' LocalApplicationData\CompanyName\ProductName\PersistedStorageFilename, and remembers it for
    ''' SaveScripts. If that file exists, its events are overlaid onto the current list. A missing
    ''' file leaves the list as designed.
    ''' </summary>
    Public Sub LoadScripts(Optional fileNameAndPath As String = Nothing)
        If Not Me.DesignMode Then

            Dim DirLocation As System.String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Application.CompanyName & "\" & Application.ProductName)
            Dim FileLocation As System.String = System.IO.Path.Combine(DirLocation, PersistedStorageFilename)


            If String.IsNullOrEmpty(fileNameAndPath) Then
                _scriptingStorageFilePath = FileLocation
            Else
                _scriptingStorageFilePath = fileNameAndPath
            End If

            If System.IO.File.Exists(_scriptingStorageFilePath) Then

                Try
                    Using BinaryReader As New BinaryReader(New FileStream(_scriptingStorageFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        Dim ScriptID = BinaryReader.ReadString()
                        ' Comparison ignores case, so "Pkg" matches "PKG"; a mismatch throws
                        ' NotSupportedException, caught below, and no events are taken.
                        If ScriptID.Equals(If(ScriptPackageIdentifier, ""), StringComparison.OrdinalIgnoreCase) = False Then _
                        Throw New NotSupportedException("The script file being loaded has a ScriptID of '" & ScriptID & "', but this application only allows for '" & ScriptPackageIdentifier & "'")

                        Dim scriptCount As Integer = BinaryReader.ReadInt32()

                        For i As Integer = 0 To scriptCount - 1
                            ' An entry that fails to read or decrypt leaves the list unchanged for
                            ' that entry, and the loop goes on to the next count.
                            Try
                                ' Reads the Int32 length written by SaveScripts, then exactly that
                                ' many bytes.
                                Dim encryptedData = BinaryReader.ReadBytes(BinaryReader.ReadInt32)
                                Dim ScriptEvent As ScriptEvent = ScriptEvent.FromBytes((New Symmetric(Symmetric.Provider.TripleDES, True)).Decrypt(New Data(encryptedData), New Data((New Guid("00000000-0000-0000-0000-000000000000")).ToByteArray())).Bytes)

                                ' A loaded event replaces the item with the same EventID, ignoring
                                ' case. File events with no match are dropped, and items absent
                                ' from the file keep their design-time values. Example: list A, B
                                ' and file b, C give A, b, with C discarded.
                                For ic As Integer = 0 To _eventList.Count - 1
                                    If _eventList.Item(ic).EventID.Equals(ScriptEvent.EventID, StringComparison.OrdinalIgnoreCase) Then
                                        _eventList.Item(ic) = ScriptEvent
                                        Exit For
                                    End If
                                Next
                            Catch ex As Exception
                            End Try
                        Next
                    End Using
                Catch ex As NotSupportedException
                    ' A package saved under another product's identifier is silently not taken.
                Catch ex As Exception
                    ' Other failures, such as a file that cannot be opened or a short header, are
                    ' shown in a message box.
                    ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me.FindForm, ex.Message, "Scripts Could Not Be Loaded", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If
        End If

    End Sub

#End Region

#Region "Properties"

    <Category("< Class Properties >")> _
    Public Property PersistedStorageFilename As String
        Get
            Return _scriptingStorageFileName
        End Get
        Set(value As String)
            _scriptingStorageFileName = value
        End Set
    End Property

    <Category("< Class Properties >"), Description("This property sets a unique ID that is written to the underlying file.  Two applications can use the same script file if they have matching IDs")> _
    Public Property ScriptPackageIdentifier As String
        Get
            Return _ScriptPackageIdentifier
        End Get
        Set(value As String)
            _ScriptPackageIdentifier = value
        End Set
    End Property

    ''' <summary>
    ''' Set before Load to choose the file; LoadScripts overwrites it with the path it actually
    ''' uses.
    ''' </summary>
    Public Property PersistedStorageFileLocation As String
        Get
            Return _scriptingStorageFilePath
        End Get
        Set(value As String)
            _scriptingStorageFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Design-time entry point for the event list; the setter rebinds only once the combo is
    ''' already bound, since Load binds it otherwise.
    ''' </summary>
    <Category("< Class Properties >"), Editor(GetType(ScriptEventsEditor), GetType(System.Drawing.Design.UITypeEditor)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), DisplayName("EventList")> _
    Public Property DesignerEventsList As BindingList(Of ScriptEvent)
        Get
            Return _eventList
        End Get
        Set(value As BindingList(Of ScriptEvent))
            _eventList = value
            If cboEvent.DataSource IsNot Nothing Then cboEvent.DataSource = _eventList
        End Set
    End Property

    ''' <summary>
    ''' Returns a new List, so adding or removing entries in it does not change the control's list.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property EventsList As List(Of ScriptEvent)
        Get
            Return _eventList.ToList()
        End Get
    End Property

   
#End Region

#Region "ComboBox Stuff"
    ''' <summary>
    ''' Builds each entry as "Name (Trigger) - State", with state taken from the nullable
    ''' EventEnabled: Enabled, Disabled, or Not configured when it has no value. " **" is appended
    ''' when the current level is at or above the event's minimum, marking it editable.
    ''' </summary>
    Private Sub cboEvent_Format(sender As Object, e As ListControlConvertEventArgs) Handles cboEvent.Format

        Dim oEvent As ScriptEvent = e.ListItem

        Dim EventRequiresUnlock As String = ""

        If _scriptLevel >= oEvent.MinimumScriptLevel Then EventRequiresUnlock = " **"

        If oEvent.EventEnabled.HasValue Then
            If oEvent.EventEnabled = True Then
                e.Value = oEvent.EventName & " (" & oEvent.EventTrigger.ToString & ") - Enabled" & EventRequiresUnlock
            Else
                e.Value = oEvent.EventName & " (" & oEvent.EventTrigger.ToString & ") - Disabled" & EventRequiresUnlock
            End If
        Else
            e.Value = oEvent.EventName & " (" & oEvent.EventTrigger.ToString & ") - Not configured" & EventRequiresUnlock
        End If

    End Sub

    Private Sub cboEvent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboEvent.SelectedIndexChanged
        ' Editing is allowed only while unlocked and with a selection; the level check happens on
        ' click.
        btnCreateEditScript.Enabled = (_unlocked AndAlso cboEvent.SelectedIndex >= 0)

        If cboEvent.SelectedIndex = -1 Then
            tipDesc.SetToolTip(lblDescription, "No event has been selected.")
            Return
        End If

        Dim oEvent As ScriptEvent = cboEvent.SelectedItem

        ' The tooltip title reuses the formatted text, so it shows the same status and asterisks.
        tipDesc.ToolTipTitle = cboEvent.GetItemText(oEvent)
        tipDesc.SetToolTip(lblDescription, oEvent.EventDescription)

    End Sub

    Private Sub btnCreateEditScript_Click(sender As Object, e As EventArgs) Handles btnCreateEditScript.Click

        If cboEvent.SelectedItem Is Nothing Then Return

        Dim sEvent As ScriptEvent = cboEvent.SelectedItem

        ' Same rule that adds " **" in the Format handler; events below the level stay listed but
        ' are refused here with a message.
        If _scriptLevel >= sEvent.MinimumScriptLevel Then

            Dim Answer As DialogResult = frmScriptEditor.ShowEditor(Me.FindForm, cboEvent.SelectedItem, _scriptLevel)

            If Answer = Windows.Forms.DialogResult.OK Then
                ' Saves the whole list, not just the edited event, to the path chosen by
                ' LoadScripts.
                SaveScripts()

                RaiseEvent ScriptChanged(sEvent.EventID)

                ' Reset the formatting
                cboEvent.FormattingEnabled = False
                ' Switching formatting off and on makes the combo run Format again so the edited
                ' event's status text refreshes.
                cboEvent.FormattingEnabled = True
            End If

        Else

            Dim msgTxt As String = "The script access level returned from the unlock request does not allow use of this script. "
            msgTxt &= vbCrLf & vbCrLf & "Script requires at least " & sEvent.MinimumScriptLevel.ToString & " access.  Current access is " & _scriptLevel.ToString
            msgTxt &= vbCrLf & vbCrLf & "NOTE: Events ending with '**' can be edited with current access level"

            ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me.FindForm, msgTxt, "Insufficient Access", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If

    End Sub
#End Region

#Region "Locking/Unlocking"
    Public ReadOnly Property UnlockedScriptLevel As ScriptingLevels
        Get
            Return _scriptLevel
        End Get
    End Property

    Public ReadOnly Property Unlocked As Boolean
        Get
            Return _unlocked
        End Get
    End Property

    ''' <summary>
    ''' Locks without raising Locked, unlike the button path, and keeps the last scripting level.
    ''' </summary>
    Public Sub LockControl()
        _unlocked = False
        btnUnlock.Values.Image = My.Resources.Resources.lock8_16x16x32

        cboEvent.Enabled = False
        btnCreateEditScript.Enabled = False
        lblDescription.Enabled = False

        lblAccessLevel.Text = "Access Level: "
    End Sub

    ''' <summary>
    ''' Toggles state: when locked it asks handlers to authorize, and when unlocked it raises Locked
    ''' first and then disables the controls.
    ''' </summary>
    Private Sub btnUnlock_Click(sender As Object, e As EventArgs) Handles btnUnlock.Click

        If Not _unlocked Then
            Dim AuthSuccess As Boolean = False
            ' With no handler attached AuthSuccess stays False and the failure path runs; a
            ' handler may change _scriptLevel even while reporting failure.
            RaiseEvent UnlockRequested(AuthSuccess, _scriptLevel)

            If AuthSuccess Then
                btnUnlock.Values.Image = My.Resources.Resources.unlock5_16x16x32
                _unlocked = True

                cboEvent.Enabled = True
                btnCreateEditScript.Enabled = True
                lblDescription.Enabled = True

                lblAccessLevel.Text = "Access Level: " & _scriptLevel.ToString

            Else
                cboEvent.Enabled = False
                btnCreateEditScript.Enabled = False
                lblDescription.Enabled = False

                btnUnlock.Values.Image = My.Resources.Resources.lock8_16x16x32
                _unlocked = False
                lblAccessLevel.Text = "Access Level: "

                ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me.FindForm, "Script editing could not be unlocked.  The authorization failed.", "Unlock Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            RaiseEvent Locked()
            _unlocked = False
            btnUnlock.Values.Image = My.Resources.Resources.lock8_16x16x32

            cboEvent.Enabled = False
            btnCreateEditScript.Enabled = False
            lblDescription.Enabled = False

            lblAccessLevel.Text = "Access Level: "
        End If

    End Sub

#End Region

End Class
