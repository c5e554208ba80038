' Declares the migration wizard form's state and builds the form. The constructor lays out the
' designer controls and attaches a tooltip to the automatic database button. It then publishes the
' license count, restores the settings-file preferences from user settings and creates the source
' and target account pickers. The tab-change handler highlights the step in the side bar whose
' index equals the active tab page's Tag. Two other handlers stop that bar from opening a context
' menu or collapsing groups. Helpers check selected source objects and replace null or DBNull
' values with defaults.
Imports Infragistics.Win.UltraWinTabControl
Imports Ellerix.TORRADORAdBrowser
Imports Ellerix.TORRADORCommon
Imports System.IO

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Work-queue folder under the user's local application data, combined once when the form is
    ''' created.
    ''' </summary>
    Dim queueLoc As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Ellerix\MBMM\WorkQueue")
    Private _PromptFormClose As Boolean = True
    ''' <summary>
    ''' Folder holding the executing assembly's first module, which is the folder the program runs
    ''' from.
    ''' </summary>
    Private _appDir As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName)
    Friend migrationPack As New Ellerix.TORRADORCommon.DomainObjects.MigrationPackage
    Dim warnResetSettings As Boolean = False
    Dim logFilePath As String = String.Empty
    Dim moveNext As Boolean = True


#Region "Variables"
    Private UpdatingExplorerbarUI As Boolean = False

    Private _ADLds As EllerixADHelperClass.EllerixADHelper.ADLds = New EllerixADHelperClass.EllerixADHelper.ADLds
    Private _TargetExchServers As New ArrayList
    Dim _Delay_GONOW As Boolean = False
    Dim _Delay_Cancel As Boolean = False
    Private wizardStack As New Stack(Of UltraTabPageControl)()
    Dim ConsoleInCloud As Boolean = False
    Dim SourceOrgInCloud As Boolean = False
    Dim TargetOrgInCLoud As Boolean = False
    Dim SupressAllDryRunWarnings As Boolean = False
    Dim WarnAboutLinkedMailboxes As Boolean = True


    Private WithEvents Ellerix365Proxy As Ellerix.MSOL.PowershellProxyInstance
    Private WithEvents _Office365Helper As Office365Helper
    Private _office365UsersCollected As Boolean = False
    Private _Office365ServiceAccountsCollected As Boolean = False
    Dim DontAllowOffice365DryRunPurge As Boolean = False

    Dim _Office365SecurityGroupAddedToJumpMailboxOnce As Boolean = False
    Dim _Office365ServiceAccountsAddedToSecurityGroupOnce As Boolean = False
    Dim _ADCEnableWarning As Boolean = False

    ''' <summary>
    ''' Starts at -1 so that no index counts as already chosen before the first random pick.
    ''' </summary>
    Dim LastRandomIndex As Integer = -1
    ''' <summary>
    ''' A single Random instance shared by the form, so that several picks made close together draw
    ''' from one sequence rather than from new, possibly identically seeded instances.
    ''' </summary>
    Dim Rnd As New Random

    Dim MapiObjects_Source As New MapiObjects
    Dim MapiObjects_Target As New MapiObjects
    Dim LoadedFromRegistryOnce As Boolean = False

    Dim _HasWarnedOnce As Boolean = False
    Private _AdvancedButtonClicked As Boolean = False
    Private DownloadUrl As String = "http://downloads.example/Products/MigrationSuite/CurrentVersion/Install.exe"
    Private _listOfEmailAddressesToSendTo As List(Of String) = New List(Of String)
    Dim AllowTabChange As Boolean = True
#End Region
    Private DryRunUsers As New List(Of EllerixADHelperClass.EllerixADHelper.DryRunUser)

    Private WithEvents btnScriptingTargetLevelSave As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents grpScriptingSourceLevel As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents btnScriptingSourceLevelCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnScriptingSourceLevelSave As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonWrapLabel1 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel

    ''' <summary>
    ''' InitializeComponent must run first because every later step touches designer controls. Saved
    ''' preferences are restored only when useDefaultFile is True; otherwise the checkboxes and path
    ''' keep their designer values.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim tt As New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("With automatic mailbox distribution, Ellerix looks at the mailbox databases in your organization, excludes databases that aren't suitable using criteria similar to that of Exchange PowerShell, and then randomly chooses a database where the mailbox should be located.", Infragistics.Win.ToolTipImage.Info, "Automatic mailbox distribution", Infragistics.Win.DefaultableBoolean.Default)
        MainUIToolTipManager.SetUltraToolTip(Me.ButAutoAssignExchangeDatabase, tt)

        ' Runs before the settings restore and outside the Try, so a failure here is not logged to
        ' the exception file.
        DoLicenseCounts()

        Try
            If My.Settings.useDefaultFile = True Then
                chkAlwaysUseSettings.Checked = My.Settings.useDefaultFile
                Me.txtSettingsFileLocation.Text = My.Settings.settingsFilePath
                chkUseSettingsFile.Checked = My.Settings.UseSettingsFile()
            End If
            ' The settings group's expanded state follows the checkbox, whether or not the saved
            ' preferences were applied above.
            If chkUseSettingsFile.Checked = True Then
                grpSettings.Expanded = True
            Else
                grpSettings.Expanded = False
            End If
            ' Called inside the Try so that a failure while building the pickers is logged instead
            ' of stopping the form's construction.
            PrepUI()
        Catch ex As Exception
            Try
                ' Appends a timestamp in sortable "s" format, the process name, a method tag, the
                ' message and the stack trace. The stack trace has every occurrence of a fixed
                ' word replaced with "Application", ignoring case. Any failure to write the log is
                ' swallowed so that the constructor still completes.
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", DateAndTime.Now.ToString("s") + ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.New" & vbNewLine & vbTab & ex.Message & vbNewLine & (Replace(ex.StackTrace, "Ellerix", "Application", 1, , CompareMethod.Text) & vbNewLine & vbNewLine))
            Catch exx As Exception

            End Try
        End Try


    End Sub

#Region "Misc. Methods"

    ''' <summary>
    ''' Takes the maximum count only when a license key exists with a non-empty LicenseID; otherwise
    ''' licCount keeps its current value. The result is parsed to Integer and stored in AppDomain
    ''' data under "licCount", so any code in the process can read it with GetData.
    ''' </summary>
    Private Sub DoLicenseCounts(Optional DoRefresh As Boolean = False)
        If Not (My.Application.ЛИСЭНСЬKey Is Nothing) Then
            If My.Application.ЛИСЭНСЬKey.LicenseID <> Guid.Empty Then
                licCount = My.Application.ЛИСЭНСЬ.MaxCount
            End If
        End If

        ' Example: with no key and licCount empty, it becomes 0, the AppDomain entry is 0 and the
        ' label reads "You have 0".
        If String.IsNullOrEmpty(licCount) Then
            licCount = 0
        End If

        AppDomain.CurrentDomain.SetData("licCount", Integer.Parse(licCount))


        Me.UltraBar_MigSteps.Groups("licensing").Items("licensecount").Text = "You have " & (licCount)
    End Sub

    ''' <summary>
    ''' Collapses the groups of four explorer bars, then builds the account pickers. The source
    ''' picker receives an explicit attribute list unless the UseLegacySourceBrowseMode app setting
    ''' is True, which defaults to False; the target picker always receives Nothing.
    ''' </summary>
    Sub PrepUI()
        UltraExplorerBar3.Groups.CollapseAll()
        UltraExplorerBar2.Groups.CollapseAll()
        UltraExplorerBar4.Groups.CollapseAll()
        exbrADOptions.Groups.CollapseAll()

        If HelperClass.ObtainAppSetting("UseLegacySourceBrowseMode", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
            sourceBrowser = New Ellerix.Classes.ADObjectBrowser.frmAccountPicker(False, New String() {"ObjectGUID", "distinguishedName", "cn", "givenname", "sn", "department", "physicaldeliveryofficename", "postaladdress", "l", "st", "postalcode", "co", "extension-data", "home-mdb", "othermailbox", "rdn", "mail", "public-delegates", "displayname", "manager", "useraccountcontrol", "proxyaddresses", "msexchhomeservername", "samaccountname", "adspath", "legacyexchangedn", "publicdelegates", "description", "wwwhomepage", "postofficebox", "homemdb", "url"})

        Else
            sourceBrowser = New Ellerix.Classes.ADObjectBrowser.frmAccountPicker(False, Nothing)
        End If
        targetBrowser = New Ellerix.Classes.ADObjectBrowser.frmAccountPicker(False, Nothing)
    End Sub
    ''' <summary>
    ''' Writes the three preferences that the constructor reads back, then saves them to user
    ''' settings so the next start restores them.
    ''' </summary>
    Private Sub SaveSettingsFilePrefs()
        My.Settings.UseSettingsFile = chkUseSettingsFile.Checked
        My.Settings.useDefaultFile = Me.chkAlwaysUseSettings.Checked
        My.Settings.settingsFilePath = txtSettingsFileLocation.Text
        My.Settings.Save()
    End Sub

#End Region
#Region "Extra References"

#End Region

#Region "Events Wizard"

    ''' <summary>
    ''' Each tab page's Tag must hold the index of its step item in group 0 of the step bar. A Tag
    ''' that CInt cannot convert, or an index outside the item range, throws and is silently caught,
    ''' leaving the previous highlight and button states as they were.
    ''' </summary>
    Private Sub UltraTab_Wizard_ActiveTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles UltraTab_Wizard.ActiveTabChanged
        Try
            Dim ActiveIndex As Integer = CInt(e.Tab.TabPage.Tag)


            Dim j As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
            ' Clears every item first so that only the active step stays highlighted.
            For Each j In Me.UltraBar_MigSteps.Groups(0).Items
                j.Settings.AppearancesSmall.Appearance.BackColor = Color.Transparent
                j.Settings.AppearancesSmall.Appearance.BorderColor = Nothing
            Next

            Me.UltraBar_MigSteps.Groups.Item(0).Items.Item(ActiveIndex).Settings.AppearancesSmall.Appearance.BackColor = Color.FromArgb(238, 149, 21)
            Me.UltraBar_MigSteps.Groups.Item(0).Items.Item(ActiveIndex).Settings.AppearancesSmall.Appearance.BorderColor = Color.MediumBlue
            ' Example: Tag 13 gives 13 + 1 = 14, the last step, so both Next and Back are
            ' disabled. Tag 0 enables only Next. Any other index leaves both buttons unchanged.
            If (ActiveIndex + 1) = 14 Then
                Me.btnNext.Enabled = False
                Me.butBack.Enabled = False
            ElseIf ActiveIndex = 0 Then
                Me.btnNext.Enabled = True
                Me.butBack.Enabled = False
            End If



        Catch ex As Exception

        End Try


    End Sub

    Private Sub UltraBar_MigSteps_ContextMenuInitializing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableContextMenuInitializingEventArgs) Handles UltraBar_MigSteps.ContextMenuInitializing
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Cancelling every collapse keeps the step list permanently visible.
    ''' </summary>
    Private Sub UltraBar_MigSteps_GroupCollapsing(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.CancelableGroupEventArgs) Handles UltraBar_MigSteps.GroupCollapsing
        e.Cancel = True
    End Sub


    Private Sub CmdAdvancedOptions_CRs_Click(sender As Object, e As EventArgs) Handles butAdvancedOptions_CRs.Click

        ObtainAdvancedContactSMTPOptionsFromUI()

    End Sub

    ''' <summary>
    ''' Returns True when the object fails, which is the opposite of a success flag. It adds at most
    ''' one message per object to the caller's FailedValidation list. Example: a primary SMTP
    ''' address containing "hasbeenmigratedto." in any letter case fails as already migrated; an
    ''' empty address fails first and skips that check.
    ''' </summary>
    Private Function ValidateSourceSelections(oADHelper As ADHelper.iObject, ByVal FailedValidation As ArrayList) As Boolean
        Dim failed As Boolean = False
        If oADHelper.PrimarySMTP.Length = 0 Then
            FailedValidation.Add("The following user, " & oADHelper.DisplayName & ", failed validation and cannot be selected for migration because it does not have a primary SMTP address. Please correct and try again")
            failed = True
        ElseIf (oADHelper.PrimarySMTP.IndexOf("HasBeenMigratedTo.", StringComparison.OrdinalIgnoreCase) >= 0) Then
            FailedValidation.Add("The following user, " & oADHelper.DisplayName & ", failed validation and cannot be selected for migration because it has already been migrated. If you would like to migrate this object again, please reset all display attributes to their original values and try again.")
            failed = True
        End If
        Return failed
    End Function

    ''' <summary>
    ''' A non-null value comes back unchanged, except that an array requested as String is joined
    ''' with a ";" after each item, so {"a","b"} becomes "a;b;". For Nothing or DBNull, the default
    ''' is chosen from the first three letters of the type's name. Numeric prefixes all return a
    ''' boxed Integer 0 rather than a value of the requested type.
    ''' </summary>
    Private Function NZ(ByVal nullableObject As Object, ByVal expectedType As System.Type) As Object
        If (nullableObject IsNot Nothing) AndAlso (nullableObject IsNot System.DBNull.Value) Then
            If (expectedType Is GetType(String)) AndAlso TypeOf nullableObject Is System.Array Then
                Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder

                For Each item In TryCast(nullableObject, Array)
                    sb.Append(item.ToString + ";")
                Next

                Return sb.ToString
            Else
                Return nullableObject
            End If
        Else
            Select Case expectedType.Name.Substring(0, 3)
                Case "Str"
                    Return "" ' Return empty string
                Case "Int", "UIn" ' Replace Int32, Int64, UInt32, etc. with 0
                    Return 0
                Case "Byt", "SBy" ' Replace Byte and SByte with zero
                    Return 0
                Case "Sin", "Dou" ' Replace Singles and Doubles with zero
                    Return 0
                Case "Cur", "Dec" ' Replace Currency and Decimals with zero
                    Return 0
                Case "Dat"
                    ' Convert.ToDateTime on a null string returns DateTime.MinValue, so a missing
                    ' date becomes that value.
                    Return System.Convert.ToDateTime(CType(Nothing, String))
                Case Else
                    ' Any other type, such as Boolean, gets Nothing.
                    Return Nothing
            End Select
        End If
    End Function


#End Region


End Class
