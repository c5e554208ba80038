Imports Xunit
Imports System.DirectoryServices
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports Ellerix.TORRADORCommon.DomainObjects
Imports AD = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper

' Brings the wizard to one of its later pages (behind the licence count) with the state the earlier pages leave (directory stand-in: source 127.0.0.2, target 127.0.0.3).
Module WizardLater
    Friend ReadOnly Src As String = If(Environment.GetEnvironmentVariable("ELLERIX_SOURCE_IP"), "127.0.0.2")
    Friend ReadOnly Tgt As String = If(Environment.GetEnvironmentVariable("ELLERIX_TARGET_IP"), "127.0.0.3")

    Sub SetField(owner As Object, name As String, value As Object)
        owner.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(owner, value)
    End Sub

    Function AtPage(page As String) As UI.FormMigration
        Dim f As New UI.FormMigration
        SetField(f, "_PromptFormClose", False)
        f.Show()
        MoveTo(f, page)
        Return f
    End Function

    ' The source and target pages' result: both forests checked, 2010 -> 2016.
    Sub Environments(f As UI.FormMigration)
        Dim p = Pack(f)
        p.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2010
        p.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016
        p.SourceEnvironment.DomainController = New EllerixDomainController(Src, "389", "Administrator", "SOURCE", "P@ssw0rd", False)
        p.TargetEnvironment.DomainController = New EllerixDomainController(Tgt, "389", "Administrator", "TARGET", "P@ssw0rd", True)
        p.SourceEnvironment.ExchangeOrgInfo = AD.GetExchangeOrgInfoFromForest(Src, 389, "SOURCE", "Administrator", "P@ssw0rd")
        p.TargetEnvironment.ExchangeOrgInfo = AD.GetExchangeOrgInfoFromForest(Tgt, 389, "TARGET", "Administrator", "P@ssw0rd")
        Field(Of ComboBox)(f, "_cboSourceExchangeVersion").SelectedIndex = 1
        Field(Of ComboBox)(f, "_cbotargetExchangeVersion").SelectedIndex = 2
    End Sub

    ' The wizard's own folder for My.Application.Info, as when it runs as MigrationWizard.exe (under the test runner it names the runner's).
    Sub AsWizardExe()
        Dim app = GetType(UI.FormMigration).Assembly.GetType("UI.My.MyProject").GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(app, New ApplicationServices.AssemblyInfo(GetType(UI.FormMigration).Assembly))
    End Sub

    ' The process's arguments (mono_runtime_set_main_args): under Mono, Application.StartupPath is the folder of the first one.
    <Runtime.InteropServices.DllImport("__Internal", EntryPoint:="mono_runtime_set_main_args")>
    Function SetProcessArgs(argc As Integer, argv() As String) As Integer
    End Function

    ' Runs body as the wizard runs as MigrationWizard.exe (AsWizardExe, and the process's arguments: Application.StartupPath then
    ' names the wizard's folder, which it starts MigConsole.exe from).
    Sub AsWizardProcess(body As Action)
        AsWizardExe()
        Dim runner = Environment.GetCommandLineArgs()
        SetProcessArgs(runner.Length, {GetType(UI.FormMigration).Assembly.Location}.Concat(runner.Skip(1)).ToArray)
        Try
            body()
        Finally
            SetProcessArgs(runner.Length, runner)
        End Try
    End Sub

    ' The selection and matching pages' result for one source user.
    Function Matched(f As UI.FormMigration, sam As String) As MigrationSelection
        Dim p = Pack(f), err As Exception = Nothing, text = ""
        Dim root = AD.GetAdObject("LDAP://" & Src & ":389/DC=source,DC=local", "", "Administrator", "P@ssw0rd", False, False, err)
        Dim ms As New MigrationSelection(New DirectorySearcher(root, "(sAMAccountName=" & sam & ")").FindOne().GetDirectoryEntry())
        Assert.True(AD.MatchUser(False, p.SourceEnvironment, p.TargetEnvironment, ms, False, Nothing, "", text, False), text)
        p.MigrationSelections.Add(ms)
        Return ms
    End Function
End Module
