Imports System.ComponentModel
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Infragistics.Win.UltraWinEditors
Imports Xunit

' 038's settings and directory match, driven through the wizard's own forms against the directory stand-in.
Public Class TorradorCommonTests
    Private Shared Function Env(ip As String, domain As String, isTarget As Boolean) As ADEnvironment
        Return New ADEnvironment With {.DomainController = New EllerixDomainController(ip, "389", "Administrator", domain, "P@ssw0rd", isTarget),
            .ExchangeOrgInfo = New EllerixADHelper.EXOrgInfo With {.OrgGUID = Guid.NewGuid.ToString}}
    End Function

    Private Shared Function Selection(ip As String, dn As String) As MigrationSelection
        Return New MigrationSelection(EllerixADHelper.GetAdObject("LDAP://" & ip & ":389/" & dn, "", "Administrator", "P@ssw0rd"))
    End Function

    ' The wizard's performance page saves the worker count and dupe-table switch and loads them back (FormMigration.MigrationConsoleAndType.vb); unset values read as 0/False/"".
    <Fact>
    Sub PerformanceSettingsRoundTripThroughTheRegistry()
        Dim names = {"ConsoleTotalWorkProcesses", "UseFileBackingForDupeTable"}
        ' Keeps the current registry values so the Finally block can put them back. Nothing marks
        ' a value that was not set.
        Dim saved = names.Select(Function(n) HelperClass.GetAppSettingContainerFromRegistry("Control").GetValue(n)).ToArray
        Try
            Dim f As New UI.FormMigration
            Dim count = Field(Of NumericUpDown)(f, "_TotalMigrationProcesses"), dupe = Field(Of UltraCheckEditor)(f, "_ChkUseFileBackingforDupeTables")
            ' These differ from the values set before the reload (1 and False), so the assertion
            ' can only pass if LoadPerfSettings read them back from the registry.
            count.Value = 7 : dupe.Checked = True
            Invoke(f, "SavePerfSettings")
            count.Value = 1 : dupe.Checked = False
            Invoke(f, "LoadPerfSettings")
            ' NumericUpDown.Value is a Decimal, hence 7D.
            Assert.Equal({7D, True}, {count.Value, dupe.Checked})
            ' A fresh GUID in the name makes sure this setting has never been written, so each
            ' type's unset result is what gets checked.
            Dim none = "NoSuchSetting" & Guid.NewGuid.ToString("N")
            Assert.Equal({0L, False, Nothing}, {HelperClass.ObtainAppSetting(none, HelperClass.AppSettingType.Number), HelperClass.ObtainAppSetting(none, HelperClass.AppSettingType.Boolean), HelperClass.ObtainAppSetting(none, HelperClass.AppSettingType.String)})
        Finally
            Using key = HelperClass.GetAppSettingContainerFromRegistry("Control")
                For i = 0 To names.Length - 1
                    ' Restores the earlier state. A value that did not exist before is deleted,
                    ' and the False argument keeps the delete from throwing if the save never
                    ' wrote it.
                    If saved(i) Is Nothing Then key.DeleteValue(names(i), False) Else key.SetValue(names(i), saved(i))
                Next
            End Using
        End Try
    End Sub

    ' The wizard's auto match (FormProgressBar's scan): a target user without a mailbox is matched as Unassigned (it waits for a store, not Merge); a source contact,
    ' which has no target user, stays unmatched.
    <Fact>
    Sub AutoMatchLeavesAMailboxlessTargetUnassignedAndAContactUnmatched()
        ' Dan is a user in the source and Erin is a contact there, per the method comment.
        Dim dan = Selection("127.0.0.2", "CN=Dan Dunn,OU=Staff,DC=source,DC=local"), erin = Selection("127.0.0.2", "CN=Erin External,OU=Staff,DC=source,DC=local")
        Dim p As New UI.FormProgressBar With {.SourceAccounts = New MigrationSelections From {dan, erin}, .SourceEnvironment = Env("127.0.0.2", "SOURCE", False),
            .TargetEnvironment = Env("127.0.0.3", "TARGET", True), .MigrationType = MigrationType.ExchangeVersion.Exchange2010}
        ' Runs the scan on the test thread by calling the DoWork handler directly. The worker
        ' allows progress reports, because ReportProgress throws when WorkerReportsProgress is
        ' False.
        Invoke(p, "BackgroundWorker1_DoWork", New BackgroundWorker With {.WorkerReportsProgress = True}, New DoWorkEventArgs(Nothing))
        Assert.True(dan.Matched)
        ' Dan is matched to the target user with the same CN in the corresponding OU under
        ' DC=target. The matched sAMAccountName is dan.
        Assert.Equal({"CN=Dan Dunn,OU=Staff,DC=target,DC=local", "dan", "OU=Staff,DC=target,DC=local"}, {dan.TargetRecipient.TargetDN, dan.TargetRecipient.TargetSamAccount, dan.TargetRecipient.TargetContainer})
        Assert.Equal(EnumAndConstant.MailboxState.Unassigned, dan.MailboxMergeState)
        Assert.False(erin.Matched)
        ' An unmatched selection still has a TargetRecipient, with an empty TargetDN.
        Assert.Equal("", erin.TargetRecipient.TargetDN)
    End Sub
End Class
