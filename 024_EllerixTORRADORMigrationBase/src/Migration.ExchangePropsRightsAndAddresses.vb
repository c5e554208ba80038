' Copies Exchange-related data for one migration selection from the source recipient to the
' target. DoExchangePropsMigration picks a route by target type: a target that is neither Office
' 365 nor intra-org goes to DoMigExchangeProps, while an Office 365 target gets the source's
' extension attributes and alias in one SetMailbox call. DoGetMailboxRightsForMigration fills a
' caller-supplied rights object from the source when a rights-related option applies.
' DoEmailAddresses, for new objects under the ForceIntraOrg setting, gathers legacy DN and X500
' addresses, migrates them and records completion in a .dat file beside the migration package. All
' three read the shared migration package and the selection's source and target recipients.
Imports System
Imports System.DirectoryServices
Imports System.Management.Automation
Imports System.IO

Imports Migration.Common
Imports Migration.Common.UserControls
Imports Migration.Common.DomainObjects
Imports System.Collections.Generic
Imports Ellerix.Common.PowerShell
Imports Ellerix.Common
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.TORRADOR.Common.HelperClass
Imports OpsMgr = Ellerix.TORRADOR.ExchMgmt2003
Imports EllerixMapi
Imports Ellerix.MSOL
Imports Ellerix.Administrator
Imports ImSOnlineProxy
Imports Ellerix.TORRADORCommon.ConnectedSystems
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.LegacyExchange
Imports System.Security.Cryptography.Pkcs
Imports Ellerix.TORRADORCommon.DomainObjects

Partial Public Class Migration : Implements IDisposable


#Region "var declaration"

#End Region

    ''' <summary>
    ''' An intra-org migration to a target that is not Office 365 matches neither branch, so nothing
    ''' is done for it.
    ''' </summary>
    Private Sub DoExchangePropsMigration(ByVal Selection As TORRADORCommon.DomainObjects.MigrationSelection)
        If MigrationPackage.IsOffice365BasedTarget = False AndAlso _MigrationPackage.MigrationType.IntraOrgMigration = False Then
            'OnPrem Exorg
            DoMigExchangeProps(Selection, GlobalLinkAttribute)
        ElseIf MigrationPackage.IsOffice365BasedTarget = True Then
            ' Dry run returns before anything is read or sent to Office 365, so the target mailbox
            ' is left untouched.
            If _MigrationPackage.IsDryRunMode = True Then
                StatusEvent(Selection, "!- Skipping migration of Exchange related attributes while in Dry Run Mode - !", True, 2334, Nothing)
                Return
            End If
            StatusEvent(Selection, TORRADORCommon.EnumAndConstant.STR_StartingMigrationOfExchangeRelatedAttributes, True, 200, Nothing)
            Dim CustomProps As New Dictionary(Of String, Object)

            ' Each source extensionAttributeN maps to the Office 365 CustomAttributeN, except the
            ' one used as GlobalLinkAttribute. For example, if GlobalLinkAttribute is
            ' "extensionAttribute7", 14 custom attributes are sent and CustomAttribute7 is left
            ' out.
            If GlobalLinkAttribute <> "extensionAttribute1" Then
                CustomProps.Add("CustomAttribute1", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute1", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute10" Then
                CustomProps.Add("CustomAttribute10", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute10", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute11" Then
                CustomProps.Add("CustomAttribute11", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute11", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute12" Then
                CustomProps.Add("CustomAttribute12", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute12", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute13" Then
                CustomProps.Add("CustomAttribute13", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute13", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute14" Then
                CustomProps.Add("CustomAttribute14", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute14", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute15" Then
                CustomProps.Add("CustomAttribute15", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute15", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute2" Then
                CustomProps.Add("CustomAttribute2", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute2", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute3" Then
                CustomProps.Add("CustomAttribute3", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute3", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute4" Then
                CustomProps.Add("CustomAttribute4", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute4", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute5" Then
                CustomProps.Add("CustomAttribute5", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute5", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute6" Then
                CustomProps.Add("CustomAttribute6", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute6", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute7" Then
                CustomProps.Add("CustomAttribute7", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute7", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute8" Then
                CustomProps.Add("CustomAttribute8", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute8", True))
            End If
            If GlobalLinkAttribute <> "extensionAttribute9" Then
                CustomProps.Add("CustomAttribute9", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "extensionAttribute9", True))
            End If
            ' The Alias is taken from the source mailNickname only when PreserveTargetAlias is not
            ' set. Otherwise the target keeps its current alias.
            If Not ObtainAppSetting("PreserveTargetAlias", AppSettingType.Boolean, "Control", False, "") Then

                CustomProps.Add("Alias", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickname", True))
            End If

            Try
                ' The MsolUser must already be stored under "MsolUserData". A missing key or a
                ' failed cast throws inside this Try and is reported through ErrorEvent.
                Dim MsolUser As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                ' SetMailbox's result is stored under "MsolUserMailboxData", so later steps can
                ' read the updated mailbox data from the target recipient.
                Selection.TargetRecipient.AdditionalProperties.Item("MsolUserMailboxData") = Ellerix365Proxy.SetMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, MsolUser.ID, CustomProps)
                StatusEvent(Selection, TORRADORCommon.EnumAndConstant.STR_CompletedMigrationOfExchangeRelatedAttributes, True, 200, Nothing)


            Catch ex As Exception
                ' The exception is reported and not rethrown, so the caller carries on after a
                ' failed attribute copy.
                ErrorEvent(Selection, "Error during copy of Exchange related attributes to Office365. See exception for errors.", ex, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' ObjRights is ByRef and is assigned only when one of the rights options applies. Otherwise it
    ''' keeps whatever value the caller passed in.
    ''' </summary>
    Private Sub DoGetMailboxRightsForMigration(ByVal Selection As TORRADORCommon.DomainObjects.MigrationSelection,
                                               ByRef ObjRights As Ellerix.Exchange2003.RightsMigration)
        ' OrElse short-circuits, so the cast of SourceRecipient to Recipient and the Is55Recipient
        ' check run only when neither of the first two options is set.
        If _MigrationPackage.UISettings.UIMigrationOptions.MigrateMailboxAccessRights OrElse _MigrationPackage.UISettings.UIMigrationOptions.AssignSourceWindowsAccountRighttoTarget OrElse (CType(Selection.SourceRecipient, TORRADORCommon.DomainObjects.Recipient).Is55Recipient AndAlso _MigrationPackage.UISettings.UIMigrationOptions.CreateAssociatedMailboxes) Then
            ' A domain controller is passed only when both the associated external account domain
            ' info and its DomainController are non-null. Each other case passes Nothing.
            If Not _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo Is Nothing Then
                If Not _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController Is Nothing Then
                    ObjRights = DoMigration_GetSourceRights(Selection, _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo.DomainController)
                Else
                    ObjRights = DoMigration_GetSourceRights(Selection, Nothing)
                End If
            Else
                ObjRights = DoMigration_GetSourceRights(Selection, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' shouldReturn tells the caller whether to stop. It is set True only when an Office 365 target
    ''' mailbox is not ready yet.
    ''' </summary>
    Private Function DoEmailAddresses(ByVal Selection As TORRADORCommon.DomainObjects.MigrationSelection, ByVal ObjectIsNEw As Boolean, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False
        ' All three conditions must hold: the object is new, ForceIntraOrg is on, and the
        ' migration type is not intra-org. Otherwise the method skips straight to its final
        ' return.
        If ObjectIsNEw AndAlso ObtainAppSetting("ForceIntraOrg", AppSettingType.Boolean, "Control", False, "") = True AndAlso _MigrationPackage.MigrationType.IntraOrgMigration = False Then
            Dim AllEMailAddresses As New List(Of String)


            ' An empty TargetLegacyExchangeDN on an Office 365 target means the mailbox is not
            ' provisioned yet. Returning TargetMailboxNotReady lets the caller retry later instead
            ' of migrating addresses too early.
            If MigrationPackage.IsOffice365BasedTarget AndAlso Selection.TargetRecipient.TargetLegacyExchangeDN = String.Empty Then
                shouldReturn = True
                Return RunState.TargetMailboxNotReady
            End If

            ' Both helpers append to the same list, in this order, before anything is written. The
            ' preserved legacy DN entries therefore come before the source X500 entries.
            DoMigration_PreserveOriginalLegacyExchangeDN(Selection, AllEMailAddresses)
            DoMigration_AddSourceX500ToTarget(Selection, AllEMailAddresses)


            ' The gathered list goes in as an array alongside the selection, which lets
            ' DoEmailAddressMigration add these extra addresses to the ones it migrates itself.
            DoEmailAddressMigration(Selection, AllEMailAddresses.ToArray)

            ' ChangeExtension swaps only the extension, so a package "job.mig" gives "job.dat" in
            ' the same folder. Using disposes the file object even if a read or write throws.
            Using objfileProps As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                objfileProps.GetDatafromFile(False)
                ' The file is read, updated with the EmailAddressMigrationDone flag and written
                ' back, in that order.
                objfileProps.SetProp("EmailAddressMigrationDone", True)
                objfileProps.WriteDataToFIle()
            End Using
        End If
        Return RunState.Failed
    End Function


End Class
