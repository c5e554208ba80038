' Base user control for a wizard whose pages are created from types, kept on the shared PageStack
' and moved between by the shared ShowPage, ShowNextPage and ShowPreviousPage, which keep the
' shared CurrentPage equal to the top of the stack. Each page has a fixed 664 x 302 size, a
' description area that expands on request and collapses again under a cursor-watching timer, a
' progress panel that slides in while the cursor is over it, and a wait overlay. OnPageBusy and
' OnPageFree lock and unlock the page's controls and raise shared events, so one handler can
' follow every page. The shared PageData and ActivityLog are state that every page sees. A
' design-time drop-down fills NextPageType from the page types in the designed assembly, and
' ProgressIcons keeps a list of ProgressLabel wrappers whose IconLabel controls are parented to
' the progress group's panel.
Imports System.ComponentModel

Public Class ctlPageTemplate
    Implements System.ComponentModel.ISupportInitialize

    ''' <summary>
    ''' Design-time drop-down for NextPageType. It lists NoPage first, then each type in the
    ''' designed assembly whose direct base type is named ctlPageTemplate. Picking NoPage stores
    ''' Nothing.
    ''' </summary>
    Private Class NextPageTypeEditor
        Inherits System.Drawing.Design.UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            ' One editor service both shows the drop-down and closes it. The handler below
            ' captures it, so selecting an item ends the blocking DropDownControl call.
            Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
            Dim listBox As New ListBox()
            AddHandler listBox.SelectedValueChanged, Sub(s, e)
                                                         editorService.CloseDropDown()
                                                     End Sub
            listBox.Items.Add(GetType(NoPage))
            Dim designerHost As Object = provider.GetService(GetType(System.ComponentModel.Design.IDesignerHost))
            ' The assembly is found through the root component's class name, so the scan covers
            ' the assembly being designed. Matching uses the base type's simple name only, so a
            ' page that derives from another page subclass is not listed.
            For Each pageType As System.Type In CType(designerHost, System.ComponentModel.Design.IDesignerHost).GetType(CStr(designerHost.RootComponentClassName)).Assembly.GetTypes().Where(Function(__) __.BaseType IsNot Nothing AndAlso __.BaseType.Name.Equals("ctlPageTemplate"))
                listBox.Items.Add(pageType)
            Next
            listBox.Width = 350
            ' The list is 16 pixels high per item, e.g. NoPage plus three page types gives a
            ' height of 64.
            listBox.Height = listBox.Items.Count * 16
            If (value Is Nothing) = False Then
                listBox.SelectedItem = value
            End If
            editorService.DropDownControl(listBox)
            ' The result is whatever is selected when the drop-down closes, so closing it without
            ' a click returns the preselected value.
            value = listBox.SelectedItem
            listBox.Dispose()
            ' value is an Object here, so Name is resolved late-bound on the Type. Mapping NoPage
            ' to Nothing means the property holds no type at all.
            If (value Is Nothing) = False AndAlso value.Name = "NoPage" Then
                Return Nothing
            Else
                Return value
            End If
        End Function
    End Class


    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

#Region "Event: PageNotification"
    ''' <summary>
    ''' Shared by every page: ShowPage and ShowNextPage push onto it, and ShowPreviousPage pops it
    ''' and takes the new top as CurrentPage.
    ''' </summary>
    Public Shared Property PageStack As New Stack(Of ctlPageTemplate)
    ''' <summary>
    ''' Shared store for passing values between pages. Keys compare without regard to case, so
    ''' "User" and "user" are the same entry.
    ''' </summary>
    Public Shared Property PageData As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Shared list filled by the Log overloads, so entries from all pages collect in one place.
    ''' </summary>
    Public Shared Property ActivityLog As New List(Of LogEntry)

    Public Delegate Sub PageNotificationEventHandler(message As String, value As Object)
    Public Event PageNotification As PageNotificationEventHandler

    ''' <summary>
    ''' Raises the instance event, so only handlers attached to this page hear it, unlike the shared
    ''' PageBusy and PageFree.
    ''' </summary>
    Protected Friend Sub OnPageNotification(message As String, value As Object)
        RaiseEvent PageNotification(message, value)
    End Sub
#End Region


#Region "Sub: ShowProgressPanel, HideProgressPanel, Property ProgressPanelInFront"
    <Category("< Class Properties >")>
    Public Property ProgressPanelVisible As Boolean
        Get
            Return _progressPanelVisible
        End Get
        Set(value As Boolean)
            _progressPanelVisible = value
            ' The mouse-check timer that drives the slide in and out runs only while this flag is
            ' true. Setting false disables it before hiding.
            timerCheck_Mouse.Enabled = value
            If value = True Then ShowProgressPanel() Else HideProgressPanel()
        End Set
    End Property

    Public Sub HideProgressPanel()
        If Me.InvokeRequired Then
            ' Hiding posts the call with BeginInvoke and does not wait. ShowProgressPanel uses the
            ' blocking Invoke, so a call from a worker thread returns only after the panel is
            ' visible.
            Me.BeginInvoke(Sub()
                               Me.HideProgressPanel()
                           End Sub)
            Exit Sub
        End If

        Me.pnlProgress.Visible = False
    End Sub

    ''' <summary>
    ''' A direct call also starts the mouse timer but leaves _progressPanelVisible unchanged, so
    ''' OnPageActivated still does nothing for this page.
    ''' </summary>
    Public Sub ShowProgressPanel()
        If Me.InvokeRequired Then
            Me.Invoke(Sub()
                          Me.ShowProgressPanel()
                      End Sub)
            Exit Sub
        End If

        Me.pnlProgress.Visible = True
        ' 265 is the slid-in position that timerSlideIn_Tick stops at and that
        ' timerCheckMouse_Tick compares against.
        Me.pnlProgress.Left = 265
        Me.pnlProgress.BringToFront()
        If Me.timerCheck_Mouse.Enabled = False Then Me.timerCheck_Mouse.Start()
    End Sub

    <Category("< Class Properties >")>
    Public Property ProgressPanelInFront As Boolean
        Get
            ' Child index 0 is the front of the z-order, so true means the panel is the front-most
            ' child of pnlMain.
            Return Me.pnlMain.Controls.GetChildIndex(pnlProgress) = 0
        End Get
        Set(value As Boolean)
            ' Only the setter marshals to the UI thread; the getter reads the index on the calling
            ' thread.
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              If value Then pnlProgress.BringToFront() Else pnlProgress.SendToBack()
                          End Sub)
                Exit Property
            End If

            If value Then pnlProgress.BringToFront() Else pnlProgress.SendToBack()
        End Set
    End Property
#End Region

#Region "Event: PageActivated, PageBusy, PageFree, OnPageActivated, OnPageBusy, OnPageFree"
    ''' <summary>
    ''' Backing field for ProgressPanelVisible, also checked by OnPageActivated.
    ''' </summary>
    Private _progressPanelVisible As Boolean = False
    Public Delegate Sub PageActivatedEventHandler()
    Public Event PageActivated As PageActivatedEventHandler

    ''' <summary>
    ''' Unless ProgressPanelVisible is true this returns without raising PageActivated. Otherwise
    ''' the panel is parked at left 650, past the 615 stop of the slide-out. From there it moves
    ''' only when the cursor enters it and the slide-in timer brings it to 265.
    ''' </summary>
    Protected Friend Overridable Sub OnPageActivated()
        If _progressPanelVisible <> True Then Exit Sub
        If Me.InvokeRequired Then
            Me.Invoke(Sub()
                          Me.pnlProgress.Left = 650
                          Me.timerCheck_Mouse.Start()
                          RaiseEvent PageActivated()
                      End Sub)
            Exit Sub
        End If
        Me.pnlProgress.Left = 650
        Me.timerCheck_Mouse.Start()
        RaiseEvent PageActivated()
    End Sub

    ''' <summary>
    ''' A shared event, so a handler attached once through the class hears about every page that
    ''' goes busy.
    ''' </summary>
    Public Shared Event PageBusy(page As ctlPageTemplate)
    ''' <summary>
    ''' Shared so that any code holding a page can mark it busy. A call from another thread
    ''' re-enters itself through the page's Invoke, so the work below always runs on the UI thread.
    ''' </summary>
    Protected Friend Shared Sub OnPageBusy(page As ctlPageTemplate, Optional DisableMainPanel As Boolean = False)
        If page.InvokeRequired Then
            page.Invoke(Sub()
                            OnPageBusy(page, DisableMainPanel)
                        End Sub)
            Exit Sub
        End If

        '... Disable all conrols in the MainPanel
        ' ---- 
        If DisableMainPanel Then
            Dim allctrl As New List(Of Control)
            page.GetAllControls(page.pnlMain, allctrl)
            ' Filtering is by type name: IconLabel, PictureBox and every type whose name contains
            ' "Label" stay enabled, so captions remain readable while input controls are locked.
            For Each c1 In allctrl.Where(Function(__) __.GetType.Name <> "IconLabel" AndAlso __.GetType.Name <> "PictureBox" AndAlso __.GetType.Name.Contains("Label") = False)
                c1.Enabled = False
            Next
        End If
        ' The wait overlay is shown whether or not DisableMainPanel was passed.
        page.ShowWaitAnimation = True
        RaiseEvent PageBusy(page)
    End Sub

    Public Shared Event PageFree(page As ctlPageTemplate)
    Protected Friend Shared Sub OnPageFree(page As ctlPageTemplate)
        If page.InvokeRequired Then
            page.Invoke(Sub()
                            OnPageFree(page)
                        End Sub)
            Exit Sub
        End If
        Dim allctrl As New List(Of Control)
        page.GetAllControls(page.pnlMain, allctrl)
        ' Every named control except IconLabel types is enabled again, so a control that was
        ' already disabled before OnPageBusy also ends up enabled.
        For Each c1 In allctrl.Where(Function(__) __.GetType.Name <> "IconLabel")
            c1.Enabled = True
        Next

        page.ShowWaitAnimation = False
        RaiseEvent PageFree(page)
    End Sub
#End Region

#Region "Class Property: CurrentPage, PreviousPage, NextPage, NextPageType"

    ''' <summary>
    ''' Set by ShowPage and ShowNextPage. ShowPreviousPage goes by PageStack instead and does not
    ''' read it.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Category("< Class Properties >")>
    Public Property [PreviousPage] As ctlPageTemplate

    ''' <summary>
    ''' Cached successor page, built by the NextPage getter on first use and disposed when
    ''' NextPageType changes.
    ''' </summary>
    Private _nextPage As ctlPageTemplate
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Category("< Class Properties >")>
    Public Property [NextPage] As ctlPageTemplate
        Get
            ' In the designer no successor is ever built, so opening a page in the designer does
            ' not create its next page.
            If Me.DesignMode Then Return Nothing
            If _nextPage Is Nothing AndAlso Me.NextPageType Is Nothing = False Then
                ' The new page shares this page's parent, fills it, is sent behind and disabled.
                ' It exists hidden until ShowNextPage enables it and brings it forward.
                _nextPage = CType(Activator.CreateInstance(Me.NextPageType), ctlPageTemplate)
                _nextPage.Parent = Me.Parent
                _nextPage.Dock = DockStyle.Fill
                _nextPage.SendToBack()
                _nextPage.Enabled = False
            End If
            Return _nextPage
        End Get
        Set(ByVal value As ctlPageTemplate)
            ' In the designer assignments are dropped, matching the getter that returns Nothing
            ' there.
            If Me.DesignMode = False Then _nextPage = value
        End Set
    End Property

    Private _NextPageType As Type
    ''' <summary>
    ''' The custom editor supplies the drop-down of page types, and Visible serialization writes the
    ''' chosen type into the subclass's designer code.
    ''' </summary>
    <Editor(GetType(NextPageTypeEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Category("< Class Properties >")>
    Public Property [NextPageType] As Type
        Get
            Return _NextPageType
        End Get
        Set(value As Type)
            ' A new type drops the page built for the old one, so a choice changed after going back
            ' takes effect.
            If value IsNot _NextPageType AndAlso _nextPage IsNot Nothing Then
                _nextPage.Dispose()
                _nextPage = Nothing
            End If
            _NextPageType = value
        End Set
    End Property
#End Region

#Region "Class Property: PageHeader, PageDescription, DescriptionSizeMore"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Category("< Class Properties >")>
    Public Property [PageHeader] As String

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Category("< Class Properties >")>
    Public Property [PageDescription] As String

    Private _descriptionSizeMore As Size
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Category("< Class Properties >")>
    Public Property [DescriptionSizeMore] As Size
        Get
            Return Me._descriptionSizeMore
        End Get
        Set(value As Size)
            _descriptionSizeMore = value
            ' A height of zero falls back to the description panel's current size. For example,
            ' Size(400, 0) is stored as pnlDescription.Size, so "show more" then keeps the size
            ' unchanged.
            If value.Height = 0 Then _descriptionSizeMore = pnlDescription.Size
        End Set
    End Property

    ' --- [ All asigned controls in the main panel    ]
    ' --- [ Also goes through all the child controls  ]
    ' --- [ Returns Count                             ]
    Private Function GetAllControls(starting As Control, ByRef list As List(Of Control)) As Integer
        ' Walks the controls depth-first. Only controls with a non-empty Name are collected and
        ' descended into, so an unnamed container and all of its children are skipped. The list is
        ' shared by reference through the recursion, so the returned count includes entries the
        ' caller had already put in it.
        If starting Is Nothing Then starting = Me
        If list Is Nothing Then list = New List(Of Control)
        If starting.Controls IsNot Nothing Then
            For Each c In starting.Controls
                If String.IsNullOrEmpty(c.Name) = False Then
                    list.Add(c)
                    If c.controls IsNot Nothing Then Me.GetAllControls(c, list)
                End If
            Next
        End If
        Return list.Count
    End Function

#End Region

#Region "Class Property: ShowWaitAnimation"
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    <Category("< Class Properties >")>
    Public Property ShowWaitAnimation As Boolean
        Get
            Return _showWaitAnimation
        End Get
        Set(value As Boolean)
            _showWaitAnimation = value
            ' The overlay follows the flag. OnPageBusy, OnPageFree and Validate all switch it.
            pnlWait.Visible = value
        End Set
    End Property
    Private _showWaitAnimation As Boolean
#End Region

#Region "Class Property: ShowShowMoreButton"
    <Category("< Class Properties >")>
    Public Property [ShowShowMoreButton] As Boolean
        Get
            Return _showmorebutton
        End Get
        Set(value As Boolean)
            _showmorebutton = value
            Me.linkShowMore.Visible = value
        End Set
    End Property
    Private _showmorebutton As Boolean = True
#End Region

#Region "Sub: Validate"
    ''' <summary>
    ''' Returns true without validating while CausesValidation is false; ShowNextPage sets it true
    ''' just before calling. The base Validating event is raised with a fresh CancelEventArgs, so a
    ''' handler that sets Cancel blocks the move. The Finally hides the wait overlay even when a
    ''' handler throws.
    ''' </summary>
    Public Function Validate() As Boolean
        If CausesValidation = False Then Return True
        Try
            ShowWaitAnimation = True
            Dim cancel As New CancelEventArgs

            MyBase.OnValidating(cancel)

            If cancel.Cancel Then Return False

            Return True
        Finally
            ShowWaitAnimation = False
        End Try
    End Function
#End Region

#Region "Class Method: LogInfo, LogError, Log"
    ''' <summary>
    ''' Shorthand for an Information entry in the shared ActivityLog.
    ''' </summary>
    Public Shared Sub LogInfo(Message As String)
        Log(EventLogEntryType.Information, Message)
    End Sub

    ''' <summary>
    ''' Appends one LogEntry, tagged with the given EventLogEntryType, to the shared ActivityLog.
    ''' </summary>
    Public Shared Sub Log(LogType As EventLogEntryType, Entry As String)
        ActivityLog.Add(New LogEntry(LogType, Entry))
    End Sub

    Public Shared Sub Log(Message As String, ex As Exception)
        ' An Error entry holds the message, a new line, then ex.ToString(), which carries the
        ' exception type, message and stack trace.
        Log(EventLogEntryType.Error, Message & vbNewLine & ex.ToString)
    End Sub

#End Region

#Region "Property: PageValidated"
    Public Property PageValidated As Boolean = False
#End Region

#Region "Property: CurrentPage, Class Method: ShowPage, ShowNextPage, ShowPreviousPage"
    ' ----[    Set as Static/Shared    ]
    Public Shared Property CurrentPage As ctlPageTemplate

    ' --- [ Create Page as Type of Control in Assembly ]
    Public Shared Function ShowPage(Of T As ctlPageTemplate)(parent As Control) As T
        ' A new T is created on each call, even if a page of that type already exists. It is shown
        ' in parent, pushed, and linked to the old CurrentPage. Unlike ShowNextPage, nothing is
        ' validated and the old page stays enabled.
        Dim page As ctlPageTemplate = Activator.CreateInstance(GetType(T))
        page.Parent = parent
        page.Dock = DockStyle.Fill
        page.Visible = True
        page.Enabled = True
        page.BringToFront()
        ' Activation runs before CurrentPage is updated, so PageActivated handlers still see the
        ' old page as CurrentPage.
        page.OnPageActivated()
        PageStack.Push(page)
        page.PreviousPage = CurrentPage
        CurrentPage = page
        Return CurrentPage
    End Function

    ' --- [ Creates Page of NextPageType ]
    Public Shared Function ShowNextPage() As ctlPageTemplate
        If CurrentPage Is Nothing Then Return Nothing


        ' Validate skips all checks unless CausesValidation is set, so it is forced on for this
        ' call. The Finally turns it off again.
        CurrentPage.CausesValidation = True

        Try
            If CurrentPage.Validate = False Then Return Nothing

            ' *** [  Create next page if Page.Nextpage Is Nothing  ]
            If CurrentPage.NextPage Is Nothing Then
                ' With no next page type set, the wizard stays where it is and the caller gets
                ' Nothing.
                If CurrentPage.NextPageType Is Nothing Then Return Nothing
                Dim nextpage As ctlPageTemplate = Activator.CreateInstance(CurrentPage.NextPageType)
                nextpage.Parent = CurrentPage.Parent
            End If

            ' *** [  Initialize next page as currentpage ]
            CurrentPage.NextPage.Dock = DockStyle.Fill
            ' The NextPage getter returns the one cached instance each time, so every call here
            ' acts on the same page.
            CurrentPage.NextPage.Visible = True
            CurrentPage.NextPage.Enabled = True
            CurrentPage.NextPage.BringToFront()
            CurrentPage.NextPage.OnPageActivated()
            PageStack.Push(CurrentPage.NextPage)
            ' The old page is only disabled. It stays in the parent and on the stack, so
            ' ShowPreviousPage can enable it again with its entered values intact.
            CurrentPage.Enabled = False
            CurrentPage.NextPage.PreviousPage = CurrentPage
            ' From here on CurrentPage refers to the new page.
            CurrentPage = CurrentPage.NextPage

            Dim tabfocus As Control = Nothing
            For Each c As Control In CurrentPage.pnlMain.Controls
                ' Picks the lowest TabIndex among pnlMain's direct children that have TabStop. The
                ' first child is the seed without that check. For example, indexes 3 (TabStop
                ' off), 1 and 2 give 1, while a single child with TabStop off still gets focus.
                If tabfocus Is Nothing OrElse (c.TabIndex < tabfocus.TabIndex AndAlso c.TabStop) Then
                    tabfocus = c
                End If
            Next
            If tabfocus Is Nothing = False Then tabfocus.Focus()

            Return CurrentPage
        Finally
            ' The Finally also runs on the early Return Nothing, so a failed validation still
            ' clears CausesValidation on the page that was checked.
            CurrentPage.CausesValidation = False
        End Try

    End Function

    ' --- [ Restores previous page ]
    Public Shared Function ShowPreviousPage() As ctlPageTemplate
        ' With only one page on the stack there is nothing to go back to.
        If PageStack.Count = 1 Then Return Nothing

        ' The popped page is not disposed. It is still the NextPage cache of the page below, so a
        ' later ShowNextPage shows the same instance again.
        Dim previous = PageStack.Pop
        CurrentPage = PageStack.Peek
        previous.Enabled = False
        CurrentPage.Enabled = True
        CurrentPage.BringToFront()
        ' The restored page is activated again, so its progress panel is parked at 650 once more
        ' if ProgressPanelVisible is set.
        CurrentPage.OnPageActivated()
        Return CurrentPage
    End Function
#End Region

#Region "Set Property Bounds so this user control never resizes"
    ' *** [     Never Resize     ]
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        ' The requested width and height are ignored so the page is always 664 x 302, matching its
        ' Minimum and Maximum sizes. Size is set only when it differs, since Mono's Size setter
        ' re-enters here even with the same values.
        MyBase.SetBoundsCore(x, y, 664, 302, specified)
        If Me.Size <> New Size(664, 302) Then Me.Size = New Size(664, 302)
    End Sub
#End Region

#Region "Method: linkShowMore_LinkClicked"
    ''' <summary>
    ''' The first click expands the description to DescriptionSizeMore, tints it and starts the
    ''' collapse timer. A click while it is expanded collapses it at once through
    ''' ResetDescriptionSize.
    ''' </summary>
    Private Sub linkShowMore_LinkClicked(sender As Object, e As EventArgs) Handles linkShowMore.LinkClicked
        If descsized Then
            ResetDescriptionSize()
            Exit Sub
        End If
        pnlDescription.Size = DescriptionSizeMore
        linkShowMore.Text = "show less..."
        pnlDescription.StateCommon.Color2 = Color.WhiteSmoke
        pnlDescription.StateCommon.ColorStyle = CType(13, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        descSized = True
        timerDescriptionCollapse.Start()
    End Sub
#End Region

#Region "Property: Name"
    <Category("< Class Properties >")>
    Public Shadows Property [Name] As String
        Get
            ' The getter always returns the type name and also writes it into an empty base Name.
            ' The setter ignores value, so a subclass named PageA keeps "PageA" whatever is
            ' assigned.
            If String.IsNullOrEmpty(MyBase.Name) Then MyBase.Name = Me.GetType.Name
            Return Me.GetType.Name
        End Get
        Set(value As String)
            MyBase.Name = Me.GetType.Name
        End Set
    End Property
#End Region

#Region "Method: ResetDescriptionSize"
    Public Sub ResetDescriptionSize()
        ' origDescSize is captured in Load, so calling this before Load sets the panel to a zero
        ' size.
        pnlDescription.Size = Me.origDescSize
        descSized = False
        pnlDescription.StateCommon.Color2 = Nothing
        pnlDescription.StateCommon.ColorStyle = Nothing
        linkShowMore.Text = "show more..."
        ' Makes pnlMain the front-most sibling again, as Load does.
        pnlMain.BringToFront()
    End Sub

    Private descSized As Boolean
    Private origDescSize As Drawing.Size
#End Region

#Region "< ! Edit Only on Subclasse ! >"
    ''' <summary>
    ''' Resizes the description panel directly, unlike DescriptionSizeMore, which only stores the
    ''' expanded size. A size set before Load becomes the collapsed size that Load captures. A size
    ''' set after Load is replaced on the next collapse.
    ''' </summary>
    Public Property DescriptionSize As Size
        Get
            Return pnlDescription.Size
        End Get
        Set(value As Size)
            pnlDescription.Size = value
        End Set
    End Property
#End Region

    Private Sub ctlPageTemplate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Records the collapsed size that ResetDescriptionSize restores.
        origDescSize = pnlDescription.Size
        Me.pnlMain.BringToFront()
        MyBase.Name = Me.GetType.Name
    End Sub

    ' --- [  Check to see if we need to collapse Description after mouse moves out  ]
    Private Sub timerDescriptionCollapse_Tick(sender As Object, e As EventArgs) Handles timerDescriptionCollapse.Tick

        ' GetChildAtPoint returns only a direct child of this page. The description counts as
        ' hovered when that child's Name matches pnlDescription, lblDescription or linkShowMore.
        Dim c = GetChildAtPoint(PointToClient(Cursor.Position))
        If c Is Nothing OrElse (c.Name <> pnlDescription.Name AndAlso c.Name <> lblDescription.Name AndAlso c.Name <> linkShowMore.Name) Then
            timerDescriptionCollapse.Stop()
            ' The timer stops first, so only one collapse is queued. The collapse waits 500 ms on
            ' a pool thread, then runs on the UI thread through Invoke, without checking the
            ' cursor again.
            Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                       Threading.Thread.Sleep(500)
                                                       Me.Invoke(Sub()
                                                                     Me.ResetDescriptionSize()
                                                                 End Sub)
                                                   End Sub)
        End If
    End Sub


    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        ' this is a design placemente for more user control if needed
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ' this is a design placemente for more user control if needed
    End Sub

#Region "Sliding ProgressPanel Methods"
    ''' <summary>
    ''' Moves the panel 40 pixels left per tick and clamps at 265. From 615 it goes 575, 535, …,
    ''' 295, and then 255 would pass 265, so it lands on 265 and the timer stops after nine ticks.
    ''' </summary>
    Private Sub timerSlideIn_Tick(sender As Object, e As EventArgs) Handles timerSlide_In.Tick
        If pnlProgress.Left <= 265 Then Exit Sub
        If pnlProgress.Left - 40 < 265 Then
            pnlProgress.Left = 265
            timerSlide_In.Stop()
        Else
            pnlProgress.Left -= 40
        End If
    End Sub

    ''' <summary>
    ''' Moves the panel 40 pixels right per tick and clamps at 615. From 265 it goes 305, …, 585,
    ''' and then 625 would pass 615, so it stops at 615. A panel parked at 650 is left where it is.
    ''' </summary>
    Private Sub timerSlideOut_Tick(sender As Object, e As EventArgs) Handles timerSlide_Out.Tick
        If pnlProgress.Left >= 615 Then Exit Sub
        If pnlProgress.Left + 40 > 615 Then
            pnlProgress.Left = 615
            timerSlide_Out.Stop()
        Else
            pnlProgress.Left += 40
        End If
    End Sub

    ''' <summary>
    ''' Each page runs this timer. A page that is not CurrentPage stops it, though the rest of this
    ''' tick still runs once. The cursor over the panel starts the slide-in, and the cursor outside
    ''' it starts the slide-out. The Enabled checks keep a running slide timer from being restarted
    ''' on every tick.
    ''' </summary>
    Private Sub timerCheckMouse_Tick(sender As Object, e As EventArgs) Handles timerCheck_Mouse.Tick
        If CurrentPage IsNot Me Then timerCheck_Mouse.Stop()
        If pnlProgress.ClientRectangle.Contains(pnlProgress.PointToClient(Cursor.Position)) AndAlso pnlProgress.Left <> 265 AndAlso timerSlide_In.Enabled = False Then
            timerSlide_Out.Stop()
            timerSlide_In.Start()
        ElseIf pnlProgress.ClientRectangle.Contains(pnlProgress.PointToClient(Cursor.Position)) = False AndAlso timerSlide_Out.Enabled = False Then
            timerSlide_In.Stop()
            timerSlide_Out.Start()
        End If
    End Sub
#End Region

#Region "ProgressIconLabel Collection"
    ''' <summary>
    ''' List wrapper that keeps parenting in step with its contents. Add and Insert set the label's
    ''' Parent to the owning control, and Remove, RemoveAt and Clear set it to Nothing.
    ''' Count-changing calls raise PropertyChanged with "Count". Both the generic and the
    ''' non-generic IList are implemented, the non-generic members casting to ProgressLabel and
    ''' passing the call on.
    ''' </summary>
    Public Class ProgressIcons
        Implements System.ComponentModel.INotifyPropertyChanged
        Implements System.Collections.Generic.IList(Of ProgressLabel)
        Implements System.Collections.IList

        Private _parent As Control
        Private _innerList As New List(Of ProgressLabel)
        Sub New(parentControl As Control)
            _parent = parentControl
        End Sub

        Public Sub ResetIcons()
            ' Sets every label back to the Question icon; the labels stay in the list.
            For Each label In Me
                label.Image = ProgressLabel.Icon.Question
            Next
        End Sub

        Public Sub Add(item As ProgressLabel) Implements ICollection(Of ProgressLabel).Add
            _innerList.Add(item)
            item.Parent = _parent
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Count"))
        End Sub

        Public Sub Clear() Implements ICollection(Of ProgressLabel).Clear
            For Each label In _innerList
                label.Parent = Nothing
            Next
            _innerList.Clear()
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Count"))
        End Sub

        Public Function Contains(item As ProgressLabel) As Boolean Implements ICollection(Of ProgressLabel).Contains
            Return _innerList.Contains(item)
        End Function

        Public Sub CopyTo(array() As ProgressLabel, arrayIndex As Integer) Implements ICollection(Of ProgressLabel).CopyTo
            ' Copies Count items starting at arrayIndex, so the array needs that much room after
            ' it.
            For i = 0 To _innerList.Count - 1
                array(i + arrayIndex) = _innerList(i)
            Next
        End Sub

        Public ReadOnly Property Count As Integer Implements ICollection(Of ProgressLabel).Count
            Get
                Return _innerList.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of ProgressLabel).IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public Function Remove(item As ProgressLabel) As Boolean Implements ICollection(Of ProgressLabel).Remove
            Dim res = _innerList.Remove(item)
            If res Then item.Parent = Nothing
            ' "Count" is raised even when the item was not found and nothing changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Count"))
            Return res
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ProgressLabel) Implements IEnumerable(Of ProgressLabel).GetEnumerator
            Return _innerList.GetEnumerator()
        End Function

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Function IndexOf(item As ProgressLabel) As Integer Implements IList(Of ProgressLabel).IndexOf
            Return _innerList.IndexOf(item)
        End Function

        Public Sub Insert(index As Integer, item As ProgressLabel) Implements IList(Of ProgressLabel).Insert
            _innerList.Insert(index, item)
            item.Parent = _parent
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Count"))
        End Sub

        Default Public Property Item(Name As String) As ProgressLabel
            Get
                ' Returns the first label whose ControlName matches without regard to case, or
                ' Nothing when none does.
                Return _innerList.FirstOrDefault(Function(__) __.ControlName.Equals(Name, StringComparison.OrdinalIgnoreCase))
            End Get
            Set(value As ProgressLabel)
                ' Copies the values onto the existing label rather than replacing it, so its
                ' IconLabel stays in place. ZIndex is copied here but Parent is not. With no match
                ' the assignment does nothing.
                Dim ctl = _innerList.FirstOrDefault(Function(__) __.ControlName.Equals(Name, StringComparison.OrdinalIgnoreCase))

                If ctl Is Nothing = False Then
                    With ctl
                        .ControlName = value.ControlName
                        .Image = value.Image
                        .LabelText = value.LabelText
                        .Padding = value.Padding
                        .Visible = value.Visible
                        .ZIndex = value.ZIndex
                    End With
                End If
            End Set
        End Property

        Default Public Property Item(index As Integer) As ctlPageTemplate.ProgressLabel Implements IList(Of ctlPageTemplate.ProgressLabel).Item
            Get
                Return _innerList(index)

            End Get
            Set(value As ctlPageTemplate.ProgressLabel)
                ' Copies onto the existing label as well, including Parent but not ZIndex, and
                ' raises "Item" rather than "Count".
                _innerList(index).ControlName = value.ControlName
                _innerList(index).Image = value.Image
                _innerList(index).LabelText = value.LabelText
                _innerList(index).Padding = value.Padding
                _innerList(index).Parent = value.Parent
                _innerList(index).Visible = value.Visible
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Item"))
            End Set
        End Property

        Public Sub RemoveAt(index As Integer) Implements IList(Of ProgressLabel).RemoveAt
            ' Parent is cleared before removal, so the control leaves the panel along with the
            ' list entry.
            _innerList(index).Parent = Nothing
            _innerList.RemoveAt(index)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Count"))
        End Sub

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Private Sub CopyTo1(array As Array, index As Integer) Implements ICollection.CopyTo
            CType(_innerList, ICollection).CopyTo(array, index)
        End Sub

        Private ReadOnly Property Count1 As Integer Implements ICollection.Count
            Get
                Return Count
            End Get
        End Property

        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return _innerList
            End Get
        End Property

        Private Function Add1(value As Object) As Integer Implements IList.Add
            Add(CType(value, ProgressLabel))
            ' IndexOf finds the first occurrence, so adding a label already in the list returns
            ' its earlier index.
            Return IndexOf(CType(value, ProgressLabel))
        End Function

        Private Sub Clear1() Implements IList.Clear
            Clear()
        End Sub

        Private Function Contains1(value As Object) As Boolean Implements IList.Contains
            Return Contains(CType(value, ProgressLabel))
        End Function

        Private Function IndexOf1(value As Object) As Integer Implements IList.IndexOf
            Return IndexOf(CType(value, ProgressLabel))
        End Function

        Private Sub Insert1(index As Integer, value As Object) Implements IList.Insert
            Insert(index, CType(value, ProgressLabel))
        End Sub

        Private ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
            Get
                Return False
            End Get
        End Property

        Private ReadOnly Property IsReadOnly1 As Boolean Implements IList.IsReadOnly
            Get
                Return IsReadOnly
            End Get
        End Property

        Private Property Item2(index As Integer) As Object Implements IList.Item
            Get
                Return Item(index)
            End Get
            Set(value As Object)
                Item(index) = CType(value, ProgressLabel)
            End Set
        End Property

        Private Sub Remove1(value As Object) Implements IList.Remove
            Remove(CType(value, ProgressLabel))
        End Sub

        Private Sub RemoveAt1(index As Integer) Implements IList.RemoveAt
            RemoveAt(index)
        End Sub
    End Class
    ''' <summary>
    ''' A plain object wrapping one IconLabel control. Its setters pass values to the control, using
    ''' Invoke when called off its UI thread, then raise PropertyChanged with the property's name.
    ''' ControlName and the Icon value are kept only in this object. Image maps the Icon value to a
    ''' resource picture.
    ''' </summary>
    Public Class ProgressLabel
        Implements System.ComponentModel.INotifyPropertyChanged
        Implements System.IDisposable

        Private _name As String
        Private _iconLabel As IconLabel
        Private _visible As Boolean = True
        Enum Icon
            Question
            Loading
            GreenCheck
            GreenOK
            RedWarning
        End Enum
        Private _icon As Icon = Icon.Question

        Sub New()
            _iconLabel = New IconLabel
            _iconLabel.Visible = True
            _visible = True
            _iconLabel.Dock = DockStyle.Bottom
            _iconLabel.Image = My.Resources.question
            _iconLabel.MinimumSize = New Drawing.Size(30, 30)
            ' Every new label starts docked to the bottom, at least 30 x 30, with the question
            ' image and the name "NewLabel", so a name lookup for "NewLabel" matches the first
            ' label not yet renamed.
            Me.ControlName = "NewLabel"
        End Sub

        Public Property Parent As Control
            Get
                Return _iconLabel.Parent
            End Get
            Set(value As Control)
                If _iconLabel.InvokeRequired Then
                    _iconLabel.Invoke(Sub()
                                          _iconLabel.Parent = value
                                      End Sub)
                Else
                    _iconLabel.Parent = value
                End If
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Parent"))
            End Set
        End Property

        Public Property [ZIndex] As Integer
            Get
                ' -1 means the label has no parent. Setting ZIndex then does nothing and raises no
                ' event.
                If _iconLabel.Parent Is Nothing Then Return -1
                Return _iconLabel.Parent.Controls.GetChildIndex(_iconLabel)
            End Get
            Set(value As Integer)
                If _iconLabel.Parent Is Nothing Then Exit Property
                If _iconLabel.InvokeRequired Then
                    _iconLabel.Invoke(Sub()
                                          _iconLabel.Parent.Controls.SetChildIndex(_iconLabel, value)
                                      End Sub)
                Else
                    ' The labels dock to the bottom, and docking follows child order, so this
                    ' index also decides where the label sits in the stack.
                    _iconLabel.Parent.Controls.SetChildIndex(_iconLabel, value)
                End If
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ZIndex"))
            End Set
        End Property

        Public Property ControlName As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ControlName"))
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _iconLabel.InvokeRequired Then
                    _iconLabel.Invoke(Sub()
                                          _iconLabel.Visible = value
                                      End Sub)
                Else
                    _iconLabel.Visible = value
                End If
                ' Stores the requested value. A WinForms control reports Visible False while its
                ' parent is hidden, so the control is not read back here.
                _visible = value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Visible"))
            End Set
        End Property
        Public Property [Padding] As Windows.Forms.Padding
            Get
                Return _iconLabel.Padding
            End Get
            Set(value As System.Windows.Forms.Padding)
                If _iconLabel.InvokeRequired Then
                    _iconLabel.Invoke(Sub()
                                          _iconLabel.Padding = value
                                      End Sub)
                Else
                    _iconLabel.Padding = value
                End If
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Padding"))
            End Set
        End Property

        Public Property [LabelText] As String
            Get
                Return _iconLabel.LabelText
            End Get
            Set(value As String)
                If _iconLabel.InvokeRequired Then
                    _iconLabel.Invoke(Sub()
                                          _iconLabel.LabelText = value
                                      End Sub)
                Else
                    _iconLabel.labelText = value
                End If
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("LabelText"))
            End Set
        End Property

        Public Property [Image] As Icon
            Get
                Return _icon
            End Get
            Set(value As Icon)
                ' The enum names and resource names do not line up one to one: GreenCheck shows
                ' round_ok, and GreenOK shows the GreenCheck picture.
                _icon = value

                If _iconLabel.InvokeRequired Then
                    _iconLabel.Invoke(Sub()
                                          Select Case value
                                              Case Icon.GreenCheck : _iconLabel.Image = My.Resources.round_ok
                                              Case Icon.GreenOK : _iconLabel.Image = My.Resources.GreenCheck
                                              Case Icon.Loading : _iconLabel.Image = My.Resources.loadinfo
                                              Case Icon.RedWarning : _iconLabel.Image = My.Resources.warning
                                              Case Icon.Question : _iconLabel.Image = My.Resources.question
                                          End Select
                                      End Sub)
                Else
                    Select Case value
                        Case Icon.GreenCheck : _iconLabel.Image = My.Resources.round_ok
                        Case Icon.GreenOK : _iconLabel.Image = My.Resources.GreenCheck
                        Case Icon.Loading : _iconLabel.Image = My.Resources.loadinfo
                        Case Icon.RedWarning : _iconLabel.Image = My.Resources.warning
                        Case Icon.Question : _iconLabel.Image = My.Resources.question
                    End Select
                End If
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Image"))
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Private disposedValue As Boolean

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Disposes the wrapped IconLabel on the first call with disposing True. Later calls do
            ' nothing more.
            If Not Me.disposedValue Then
                If disposing Then
                    _iconLabel.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ' ----[    Return the PageProgress Icons list    ]
    <Category("< Class Properties >")>
    <Editor(GetType(Design.CollectionEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property ProgressIconLabels As ProgressIcons
        Get
            ' Created on first read and bound to grpProgress.Panel, so every label added through
            ' it appears in that panel. Content serialization has the designer write the labels
            ' themselves into the subclass's designer code.
            If _iconLabels Is Nothing Then _iconLabels = New ProgressIcons(grpProgress.Panel)
            Return _iconLabels
        End Get
    End Property
    Private _iconLabels As ProgressIcons
#End Region

End Class
