' Runs a setup wizard in a borderless Krypton form, with pages hosted by ctlPageTemplate inside
' grpMain's panel and a header that shows each page's title and description. Next, Prev, Cancel
' and Close move through or leave the page stack. Pages raise PageBusy and PageFree to lock and
' unlock Next while they work. The header can be dragged to move the window, and two shared
' helpers ask a PowerShell proxy for a tenant's default or initial domain.
Imports System.Runtime.InteropServices
Imports Ellerix.Proxies

Public Class frmSetupAndConfig

	Public Const WM_NCLBUTTONDOWN As Integer = &HA1
	Public Const HT_CAPTION As Integer = 2

	<DllImportAttribute("user32.dll")>
	Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
	End Function

	<DllImportAttribute("user32.dll")>
	Public Shared Function ReleaseCapture() As Boolean
	End Function

	<DllImport("user32")>
	Private Shared Function GetKeyboardState(ByVal keyState As Byte()) As Boolean
	End Function

	''' <summary>
	''' Presses on the header area start a native window move. Releasing capture and then posting a
	''' non-client button-down with HT_CAPTION makes Windows treat the press as a title-bar press.
	''' This only happens on Win32NT.
	''' </summary>
	Private Sub Me_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles grpMain.MouseDown, hdrMain.MouseDown
		If e.Button = Windows.Forms.MouseButtons.Left Then
			If e.Y < hdrMain.Bottom Then
				If Environment.OSVersion.Platform = PlatformID.Win32NT Then
					ReleaseCapture()
					SendMessage(Handle, WM_NCLBUTTONDOWN, HT_CAPTION, 0)
				End If
			End If
		End If
	End Sub


	Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click

		' Turns off validation on the top page so that a failing validator cannot block the close.
		CType(ctlPageTemplate.PageStack.Peek(), System.Windows.Forms.Control).CausesValidation() = False

		Dim sMsg As String = "Canceling setup before completion can cause migration issues. " & vbCrLf
		sMsg = sMsg & "Are you sure?"
		' The form closes on any answer except No.
		If ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, sMsg, "Confirm Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.No Then

			Me.Close()

		End If
	End Sub

	Private Sub btnNext_Click(sender As System.Object, e As System.EventArgs) Handles btnNext.Click

		Dim thisCursor As Cursor = Cursor.Current

		Try

			' Next with Ctrl+Shift+Alt held goes back one page instead. The Finally block still
			' runs after Exit Sub and re-enables Next. ModifierKeys reads the keys where user32's
			' GetKeyboardState is missing (Mono).
			Const chord As Keys = Keys.Control Or Keys.Shift Or Keys.Alt
			If (Control.ModifierKeys And chord) = chord Then
				btnPrev_Click(sender, e)
				Exit Sub
			End If

			' Disables Next so it cannot be clicked again while the page changes; the Finally
			' block turns it back on.
			btnNext.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.False

			Cursor.Current = Cursors.WaitCursor

			ctlPageTemplate.ShowNextPage()

			' On the last page, Close replaces Next and Cancel.
			If TypeOf ctlPageTemplate.CurrentPage Is pageCompleted Then
				btnNext.Visible = False
				btnCancel.Visible = False
				btnClose.Visible = True

			End If
			SetPageHeader()
		Finally
			Cursor.Current = thisCursor
			btnNext.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
		End Try
	End Sub

	Private Sub SetPageHeader()
		' Skips the header update when no page is on the stack.
		If ctlPageTemplate.PageStack.Count <> 0 Then
			Me.hdrMain.Values.Heading = ctlPageTemplate.CurrentPage.PageHeader
			Me.hdrMain.Values.Description = ctlPageTemplate.CurrentPage.PageDescription
		End If
	End Sub


	Private Sub frmSetupAndConfig_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

		' Loads the first page into grpMain's panel, then fills the header from it.
		ctlPageTemplate.ShowPage(Of pageWelcome)(Me.grpMain.Panel)
		SetPageHeader()

		Me.KPMain.BasePalette = New ComponentFactory.Krypton.Toolkit.PaletteOffice2010Blue()
		Me.KPMain.Common.StateCommon.Content.ShortText.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
		Me.KPMain.ResumeUpdates(True)

		' Subscribes after the first page is shown, so the welcome page's own setup cannot toggle
		' Next.
		AddHandler ctlPageTemplate.PageBusy, AddressOf Page_Busy
		AddHandler ctlPageTemplate.PageFree, AddressOf Page_Free
	End Sub

	Private Sub btnPrev_Click(sender As System.Object, e As System.EventArgs) Handles btnPrev.Click

		If ctlPageTemplate.CurrentPage IsNot Nothing Then
			ctlPageTemplate.ShowPreviousPage()
			SetPageHeader()
		End If

		btnPrev.Visible = False
	End Sub

	''' <summary>
	''' Runs a Microsoft Graph PowerShell query through the proxy for the id of the domain marked
	''' IsDefault. On an OK reply, a CoreType result gives its Value and a ComplexType gives its
	''' "name" property. Any other code or value type returns Nothing.
	''' </summary>
	Shared Function GetDefaultOffice365Domain(proxy As Powershell.ProxyClient, msolID As Guid) As String

		Dim res As Powershell.Return = proxy.CallMSOLPowershellScript(msolID, "get-MgDomain | ?{$_.IsDefault -eq $True} | select -expandproperty id", True)

		If res.Code = Net.HttpStatusCode.OK Then
			If TypeOf res.Value Is CoreType Then
				Return res.Value.ToCoreType.Value
			ElseIf TypeOf res.Value Is ComplexType Then
				Return res.Value.ToComplexType.PropValue("name")
			End If
		End If

		Return Nothing

	End Function

	''' <summary>
	''' Same as GetDefaultOffice365Domain, but selects the domain marked IsInitial.
	''' </summary>
	Shared Function GetInitialOffice365Domain(proxy As Powershell.ProxyClient, msolID As Guid) As String

		Dim res As Powershell.Return = proxy.CallMSOLPowershellScript(msolID, "get-MgDomain | ?{$_.IsInitial -eq $True} | select -expandproperty id", True)

		If res.Code = Net.HttpStatusCode.OK Then
			If TypeOf res.Value Is CoreType Then
				Return res.Value.ToCoreType.Value
			ElseIf TypeOf res.Value Is ComplexType Then
				Return res.Value.ToComplexType.PropValue("name")
			End If
		End If

		Return Nothing

	End Function

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Enter and Esc route to the Krypton header buttons through the formButton wrappers,
		' because those buttons are not IButtonControl controls.
		AcceptButton = New formButton(btnNext, DialogResult.OK, True)
		CancelButton = New formButton(btnCancel, DialogResult.Cancel, False)

	End Sub

	''' <summary>
	''' Adapts a Krypton header-group button spec to IButtonControl so the form can use it as
	''' AcceptButton or CancelButton. PerformClick forwards to the wrapped button.
	''' </summary>
	Private Class formButton
		Implements IButtonControl
		Private _res As System.Windows.Forms.DialogResult
		Private _btn As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
		Private _default As Boolean

		Sub New(KButton As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup, dialogResult As DialogResult, isDefault As Boolean)
			_btn = KButton
			_res = dialogResult
			_default = isDefault
		End Sub

		Public Property DialogResult As DialogResult Implements IButtonControl.DialogResult
			Get
				Return _res
			End Get
			Set(value As DialogResult)
				_res = value
			End Set
		End Property

		Public Sub NotifyDefault(value As Boolean) Implements IButtonControl.NotifyDefault
			_default = value
		End Sub

		Public Sub PerformClick() Implements IButtonControl.PerformClick
			_btn.PerformClick()
		End Sub
	End Class

	Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
		Me.Close()
		' Exits the whole application, not just this form.
		Application.Exit()
	End Sub

	Private Sub Page_Busy()
		Me.btnNext.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.False
	End Sub

	Private Sub Page_Free()
		Me.btnNext.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
	End Sub

End Class
