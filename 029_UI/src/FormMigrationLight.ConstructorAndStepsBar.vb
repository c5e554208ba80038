' Sets up the light migration wizard form and keeps its steps bar in sync with the active wizard
' tab. The constructor builds the designer controls, attaches a tooltip to the automatic database
' button, publishes the license count, then runs PrepUI. PrepUI collapses the option bars and
' creates the source and target account pickers. The tab-change handler highlights the matching
' step item and sets the Next and Back buttons. Helpers check a selected source object before
' migration and turn null or DBNull values into type defaults.
Imports System.ComponentModel

Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.Classes.ADObjectBrowser
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.Services.MigSteps
Imports Ellerix.TORRADORAdBrowser
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports DevExpress.XtraReports.UI
Imports UnusedReports
Imports LicenseOptions
Imports Ellerix.TORRADORCommon.CredentialManagerClass
Imports System.Security.Claims
Imports DevExpress.Utils
Imports System.IO
Imports System.DirectoryServices.AccountManagement
Imports PowershellScriptingConfigurator
Imports Ellerix.MSOL

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form


    Private WithEvents KryptonWrapLabel1 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
    ''' <summary>
    ''' Work queue folder under the current user's local application data folder.
    ''' </summary>
    Dim queueLoc As String = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Ellerix\MBMM\WorkQueue")
    Dim _PromptFormClose As Boolean = True
    ''' <summary>
    ''' Folder holding the executing assembly, taken from the path of its first module.
    ''' </summary>
    Dim _appDir As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName)
    Friend migrationPack As New MigrationPackage
    Dim warnResetSettings As Boolean = False
    Dim logFilePath As String = String.Empty
    Dim moveNext As Boolean = True
    Dim UpdatingExplorerbarUI As Boolean = False
    Dim _ADLds As New EllerixADHelper.ADLds
    Dim _TargetExchServers As New ArrayList
    Dim _Delay_GONOW As Boolean = False
    Dim _Delay_Cancel As Boolean = False
    Dim wizardStack As New Stack(Of Infragistics.Win.UltraWinTabControl.UltraTabPageControl)
    Dim ConsoleInCloud As Boolean = False
    Dim SourceOrgInCloud As Boolean = False
    Dim TargetOrgInCLoud As Boolean = False
    Dim SupressAllDryRunWarnings As Boolean = False
    Dim WarnAboutLinkedMailboxes As Boolean = True

#Region "Office365 Properties"
    Private WithEvents Ellerix365Proxy As PowershellProxyInstance
    Private WithEvents _Office365Helper_Target As Office365Helper
    Private WithEvents _Office365Helper_Source As Office365Helper

    Dim _office365UsersCollected As Boolean = False
    Dim _TargetOffice365ServiceAccountsCollected As Boolean = False
    Dim _SourceOffice365ServiceAccountsCollected As Boolean = False
    Dim DontAllowOffice365DryRunPurge As Boolean = False
    Dim _Office365ServiceAccountsAddedToSecurityGroupOnce As Boolean = False
    Dim _Office365SourceServiceAccountsAddedToSecurityGroupOnce As Boolean = False
    Dim _Office365SecurityGroupAddedToJumpMailboxOnce As Boolean = False
    Dim _Office365SourceSecurityGroupAddedToJumpMailboxOnce As Boolean = False
    Dim _ADCEnableWarning As Boolean = False
#End Region


    Dim LastRandomIndex As Integer = -1
    Dim Rnd As New Random
    Dim MapiObjects_Source As New MapiObjects
    Dim MapiObjects_Target As New MapiObjects

    Dim LoadedFromRegistryOnce As Boolean = False
    Dim _HasWarnedOnce As Boolean = False
    Dim _AdvancedButtonClicked As Boolean = False
    Dim DownloadUrl As String = "http://downloads.example/Products/Migration_Suite_for_Exchange/CurrentVersion/Install.PMSE6.5.Express.exe"
    Dim _listOfEmailAddressesToSendTo As New List(Of String)
    Dim AllowTabChange As Boolean = True
    Dim DryRunUsers As New List(Of EllerixADHelper.DryRunUser)

    ''' <summary>
    ''' InitializeComponent must run first, because the tooltip and DoLicenseCounts both use
    ''' designer-created controls. DoLicenseCounts sits outside the Try, so its exceptions escape
    ''' the constructor. A PrepUI failure is only logged, and the form is still built.
    ''' </summary>
    Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        Dim tt As New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("With automatic mailbox distribution, Ellerix looks at the mailbox databases in your organization, excludes databases that aren't suitable using criteria similar to that of Exchange PowerShell, and then randomly chooses a database where the mailbox should be located.", Infragistics.Win.ToolTipImage.Info, "Automatic mailbox distribution", Infragistics.Win.DefaultableBoolean.[Default])
        Me.MainUIToolTipManager.SetUltraToolTip(ButAutoAssignExchangeDatabase, tt)
        DoLicenseCounts()

        Try

            PrepUI()

        Catch ex As Exception
            Try
                ' The log entry has a sortable timestamp, the process name, the method, the
                ' message and the stack trace. Every case-insensitive match of the namespace
                ' prefix in the trace is replaced with "Application". The empty inner Catch keeps
                ' a failed file write from throwing out of the constructor.
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess().ProcessName & " - Current Method: FormMigrationLight.New" & vbNewLine & vbTab & ex.Message & vbNewLine & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbNewLine & vbNewLine)
            Catch
            End Try
        End Try

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' licCount is compared to an empty string, so it holds text. It is filled from the license's
    ''' MaxCount only when the license key object exists.
    ''' </summary>
    Private Sub DoLicenseCounts(Optional ByVal DoRefresh As Boolean = False)

        If Not My.Application.ЛИСЭНСЬKey Is Nothing Then
            licCount = My.Application.ЛИСЭНСЬ.MaxCount
        End If


        ' A null or empty count becomes "0", so the parse below gets a number and the label reads
        ' "You have 0".
        If String.IsNullOrEmpty(licCount) Then
            licCount = 0
        End If

        ' The parsed count is stored in AppDomain data under "licCount", where any code in the
        ' same domain can read it. Non-numeric text would make Integer.Parse throw.
        System.AppDomain.CurrentDomain.SetData("licCount", Integer.Parse(licCount))
        Me.UltraBar_MigSteps.Groups("licensing").Items("licensecount").Text = "You have " & licCount
    End Sub

    ''' <summary>
    ''' Collapses the four option explorer bars and then creates both account pickers. Both pickers
    ''' must exist before any browsing starts.
    ''' </summary>
    Public Sub PrepUI()
        Me.UltraExplorerBar3.Groups.CollapseAll()
        Me.UltraExplorerBar2.Groups.CollapseAll()
        Me.UltraExplorerBar4.Groups.CollapseAll()
        Me.exbrADOptions.Groups.CollapseAll()

        ' The setting defaults to False. Unless legacy browse mode is turned on, the source picker
        ' is given an explicit list of directory attributes to load. The target picker always gets
        ' Nothing.
        If ObtainAppSetting("UseLegacySourceBrowseMode", AppSettingType.Control, "Control", False, "") = False Then
            sourceBrowser = New frmAccountPicker(False, New String() {"ObjectGUID", "distinguishedName", "cn", "givenname", "sn", "department", "physicaldeliveryofficename", "postaladdress", "l", "st", "postalcode", "co", "extension-data", "home-mdb", "othermailbox", "rdn", "mail", "public-delegates", "displayname", "manager", "useraccountcontrol", "proxyaddresses", "msexchhomeservername", "samaccountname", "adspath", "legacyexchangedn", "publicdelegates", "description", "wwwhomepage", "postofficebox", "homemdb", "url"})
        Else
            sourceBrowser = New frmAccountPicker(False, Nothing)
        End If

        targetBrowser = New frmAccountPicker(False, Nothing)

    End Sub

    ''' <summary>
    ''' Each tab page's Tag holds its zero-based step index, which is also the position of its item
    ''' in the first steps group.
    ''' </summary>
    Private Sub UltraTab_Wizard_ActiveTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles UltraTab_Wizard.ActiveTabChanged
        Try
            Dim iPos As Integer = e.Tab.TabPage.Tag


            ' Every item's highlight is cleared first, so only the active step stays orange with a
            ' blue border.
            For Each item As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem In Me.UltraBar_MigSteps.Groups(0).Items
                item.Settings.AppearancesSmall.Appearance.BackColor = Color.Transparent
                item.Settings.AppearancesSmall.Appearance.BorderColor = Nothing
            Next

            Me.UltraBar_MigSteps.Groups(0).Items(iPos).Settings.AppearancesSmall.Appearance.BackColor = Color.FromArgb(238, 149, 21)
            Me.UltraBar_MigSteps.Groups(0).Items(iPos).Settings.AppearancesSmall.Appearance.BorderColor = Color.MediumBlue


            ' True only for index 13, the last step, where both buttons are turned off. At index 0
            ' only Next is on. For any other index the buttons stay as they were.
            If (iPos + 1) = 14 Then
                Me.btnNext.Enabled = False
                Me.butBack.Enabled = False
            ElseIf iPos = 0 Then
                Me.btnNext.Enabled = True
                Me.butBack.Enabled = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stops the steps bar from showing any context menu.
    ''' </summary>
    Private Sub UltraBar_MigSteps_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles UltraBar_MigSteps.ContextMenuInitializing
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Cancels every collapse, so the step groups always stay open.
    ''' </summary>
    Private Sub UltraBar_MigSteps_GroupCollapsing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableGroupEventArgs) Handles UltraBar_MigSteps.GroupCollapsing
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Returns True when validation fails and adds a message to the caller's list. Because of the
    ''' ElseIf, each object gets at most one message.
    ''' </summary>
    Private Function ValidateSourceSelections(ByVal oADHelper As Ellerix.TORRADORAdBrowser.ADHelper.iObject, ByVal FailedValidation As ArrayList) As Boolean
        Dim FailedValidations As Boolean = False

        If oADHelper.PrimarySMTP.Length = 0 Then
            FailedValidation.Add("The following user, " & oADHelper.DisplayName & ", failed validation and cannot be selected for migration because it does not have a primary SMTP address. Please correct and try again")
            FailedValidations = True
        ElseIf oADHelper.PrimarySMTP.IndexOf("HasBeenMigratedTo.", StringComparison.OrdinalIgnoreCase) >= 0 Then
            FailedValidation.Add("The following user, " & oADHelper.DisplayName & ", failed validation and cannot be selected for migration because it has already been migrated. If you would like to migrate this object again, please reset all display attributes to their original values and try again.")
            FailedValidations = True
        End If

        Return FailedValidations
    End Function


    ''' <summary>
    ''' Picks a default by the first three letters of the expected type's name. For Int32 ("Int") or
    ''' Double ("Dou") it returns 0, for DateTime ("Dat") Date.MinValue, and for Boolean ("Boo")
    ''' Nothing. The 0 is a boxed Integer, whatever numeric type was asked for.
    ''' </summary>
    Private Function NZ(ByVal nullableObject As Object, ByVal expectedType As Type) As Object

        Dim returnValue As Object
        If nullableObject Is Nothing OrElse
            nullableObject Is DBNull.Value Then

            Select Case expectedType.Name.Substring(0, 3)
                Case "Str" : returnValue = ""
                Case "Int", "UIn", "Byt", "SBy", _
                        "Sin", "Dou", "Cur", "Dec" : returnValue = 0
                Case "Dat" : returnValue = Date.MinValue
                Case Else
                    returnValue = Nothing
            End Select

        Else

            ' When a String is expected and the value is an array, each element is joined with a
            ' ";" after it. So {"a","b"} becomes "a;b;". Any other value is returned as it is.
            If expectedType Is GetType(String) AndAlso TypeOf nullableObject Is Array Then

                Dim sb As New System.Text.StringBuilder
                For Each sVal As Object In nullableObject
                    sb.Append(sVal.ToString & ";")
                Next

                returnValue = sb.ToString
            Else
                returnValue = nullableObject
            End If

        End If

        Return returnValue

    End Function


End Class
