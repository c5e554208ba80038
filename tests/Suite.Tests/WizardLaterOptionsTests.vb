Imports Ellerix.TORRADORCommon.DomainObjects
Imports Infragistics.Win.UltraWinEditors
Imports Xunit

' Pages 8 and 9, Data Migration Options and Target Properties: Next keeps the choices in the batch.
Public Class WizardLaterOptionsTests
    <Fact>
    Sub NextKeepsTheDataMigrationChoices()
        Using f = AtPage("pageMailDataOptions")
            ' Sets the target version directly in the batch, in place of the earlier version
            ' pages.
            Pack(f).MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016
            ' The check boxes are a mix of ticked and unticked, so the assertion shows each one
            ' mapped to its own batch field.
            Field(Of UltraCheckEditor)(f, "_chkMigFoldersAndData").Checked = True
            Field(Of UltraCheckEditor)(f, "_chkMigRules").Checked = False
            Field(Of UltraCheckEditor)(f, "_chkDoNotMigOverMSGDays").Checked = True
            Field(Of UltraNumericEditor)(f, "_txtMessageDays").Value = 30
            Field(Of Button)(f, "_btnNext").PerformClick()
            Dim o = Pack(f).UISettings.UIDataMigrationOptions
            ' The order is folders and data, rules, then the message-age limit.
            Assert.Equal({True, False, True}, {o.MigrateMailboxFoldersAndData, o.MigrateMailboxRules, o.DoNotMigrateMsgOverDays})
            ' The 30 days from the numeric editor are kept as RestrictedMessagesLifeDays.
            Assert.Equal(30, CInt(o.RestrictedMessagesLifeDays))
            Assert.Equal("pageTargetProperties", Page(f))
        End Using
    End Sub

    <Fact>
    Sub NextKeepsSpecifiedStorageLimitsForTheTargetMailboxes()
        Using f = AtPage("pageTargetProperties")
            ' Option index 2 corresponds to UISizeLimitOption.CustomSettings, as the next
            ' assertion checks.
            Field(Of UltraOptionSet)(f, "_ExchangeStorageLimits").CheckedIndex = 2
            Field(Of UltraCheckEditor)(f, "_chkIssueWarningatKB").Checked = True
            Field(Of UltraNumericEditor)(f, "_txtIssueWarningAtKB").Value = 900000
            Field(Of Button)(f, "_btnNext").PerformClick()
            Dim limits = Pack(f).UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits
            Assert.Equal(UISizeLimitOption.CustomSettings, limits.UISetting)
            Assert.True(limits.IssueWarning)
            ' The 900000 set in the editor comes back as a Long in KB.
            Assert.Equal(900000L, limits.IssueWarningAtKB)
            Assert.Equal("pageMigrationOptions", Page(f))
        End Using
    End Sub
End Class
