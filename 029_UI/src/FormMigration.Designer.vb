Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    Public Shared contactsCreationSettings As System.IO.MemoryStream = Nothing

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraGroupBox2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents pageWelcome As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pagePlatformSelections As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel8 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents pageCoexistence As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pageSourceEnvironment As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pageTargetEnvironment As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraLabel9 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel10 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel11 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel12 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel13 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel15 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel16 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblTabDescription_SourceServer As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblTabCaption_SourceServer As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraTab_Wizard As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraBar_MigSteps As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraLabel27 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents butLearnAbtCoexistence As Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
    Friend WithEvents rdoCoexistoptions As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents UltraPictureBox5 As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
    Friend WithEvents UltraLabel31 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblSourceValidate As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents pageSourceSelections As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pageTargetMatching As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pageStoreAssignments As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pageMailDataOptions As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pageTargetProperties As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraLabel22 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel23 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel46 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel47 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents pageMigrationOptions As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lbltargetChecks As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraPopupControlContainer1 As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents UltraLabel4 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel5 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents tabMatchedRecipients As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage3 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents pageMatchedRecipients As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl15 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lstvMatchedRecipientsLV As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents lstvUnmatchedRecipients As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents lblAssignedRecipientsCount As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cboGroupByMailStore As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents UltraLabel14 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel18 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lstvMailStoreAssigments As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents UltraLabel19 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblDataMigrationOptions As Infragistics.Win.Misc.UltraLabel
End Class
