' Sets the per-user client access features (IMAP4, POP3, ActiveSync, MAPI and OWA) of an Office
' 365 target mailbox, and runs the one-time setup for a newly created target object.
' DoNewObjectandEmailAddresses is the entry point of that setup. It logs and adjusts directory
' settings for other targets, calls DoOffice365MailFeatures, preserves identity and legacy DN
' data, and gathers addresses into one list that is sent to DoEmailAddressMigration. The methods
' share the _MigrationPackage settings, the _Office365SOBs collection and the package file
' location. The finished sequence is recorded as a flag in a .dat file next to the package, and
' the caller's ObjectIsNEw flag is cleared.
Option Explicit On 

Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon
Imports Ellerix.CommonClasses.Utilities
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.TORRADORHostMigration
Imports Ellerix.AdminApi.LDAP
Imports Ellerix.AdminApi.Categories
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.TORRADORMsgQ.MsgQToServiceObj
Imports Ellerix.TORRADORMsgQ
Imports System.IO
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports Ellerix.AdminApi.SMTPObjects
Imports Ellerix.AdminApi.PFG
Imports MigBase = Ellerix.TORRADORMigration.Base
Imports System.Security.Cryptography
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports Ellerix.TORRADORPowershellExecutor
Imports Ellerix.SolutionSettingsManager
Imports system.reflection


Partial Public Class Migration
    Implements IDisposable


    ''' <summary>
    ''' Does nothing unless the target is Office 365 based. Each of the five features is driven by
    ''' its own UIOptionsSet value: PlugIn_Specific copies the value from the source directory
    ''' object, Off and On force it, and any other value leaves that feature untouched. Each feature
    ''' that is changed gets its own SetCASMailbox call with a one-entry dictionary. A failure is
    ''' reported through ErrorEvent and swallowed, so the remaining features are still processed.
    ''' </summary>
    Private Sub DoOffice365MailFeatures(ByVal Selection As MigrationSelection)
        If MigrationPackage.IsOffice365BasedTarget Then
            ' DirectCast requires the "MsolUserData" entry to be an MSOL.MsolUser, or an
            ' InvalidCastException is thrown before any feature is handled. The user's ID
            ' identifies the target mailbox in every SetCASMailbox call below.
            Dim msolUser As MSOL.MsolUser = DirectCast(Selection.TargetRecipient.AdditionalProperties.Item("MsolUserData"), MSOL.MsolUser)
            StatusEvent(Selection, "Starting Mailbox Feature analysis", True, 200, Nothing)
            Dim srcDE As DirectoryEntry = Nothing
            ' In the on-premises-to-Office 365 scenario the settings are read from the target
            ' recipient's coexistence object rather than the source recipient's directory object.
            ' Every PropExists, GetStringArray and GetInt32Prop call below reads from srcDE.
            If MigrationPackage.CurrentMigrationScenario = MigrationScenario.ExchangeOnPremises_To_Office365 Then
                srcDE = Selection.TargetRecipient.CurrentCoexistanceObject
            Else
                srcDE = Selection.SourceRecipient.CurrentDirectoryObject
            End If
            ' IMAP4 first. The order of the five Select blocks matters only in that the OWA block
            ' can leave the method early.
            Select Case _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetIMAP4Access
                Case UIOptionsSet.PlugIn_Specific
                    ' A per-user value can only be copied from sources other than Exchange 5.5.
                    ' For those sources a status message is logged and the target keeps its
                    ' current value.
                    If _MigrationPackage.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange_5_5 Then
                        'this seeting if it exists on source will only be copied if Exchange version is 2000 or higher
                        If PropExists(srcDE, "protocolSettings") Then
                            ' protocolSettings is multi-valued. Each entry starts with a protocol
                            ' name followed by fields separated by "§", and the second field holds
                            ' the enabled flag tested below.
                            Dim srcSettings() As String = GetStringArray(srcDE, "protocolSettings")
                            Dim foundIMAP As Boolean = False
                            Dim enabled As Boolean = False
                            ' Only the first entry starting with "IMAP4" is used, because Exit For
                            ' stops the scan. StartsWith is case-sensitive, so an entry written in
                            ' other letter case is not matched.
                            For j As Integer = 0 To srcSettings.Length - 1
                                If srcSettings(j).StartsWith("IMAP4") Then
                                    StatusEvent(Selection, "Source object's IMAP4 settings are: " & srcSettings(j), True, 200, Nothing)
                                    Dim sVals() As String = srcSettings(j).Split("§")
                                    ' Worked cases: "IMAP4§1§..." gives sVals(1) = "1", so the
                                    ' feature is enabled. "IMAP4§0" leaves enabled False.
                                    ' "IMAP4§§" gives an empty second field, which is also treated
                                    ' as enabled.
                                    If String.IsNullOrEmpty(sVals(1)) OrElse sVals(1) = "1" Then
                                        enabled = True
                                    End If
                                    foundIMAP = True
                                    Exit For
                                End If
                            Next
                            ' With no IMAP4 entry no call is made, and the target keeps whatever
                            ' value it already has.
                            If Not foundIMAP Then
                                StatusEvent(Selection, "Source object does not have a value for IMAP4 feature...nothing to copy", True, 200, Nothing)
                            Else
                                StatusEvent(Selection, "Source object's IMAP4 feature has been determined and will be set to Enabled=" & enabled.ToString, True, 200, Nothing)
                                ' The dictionary key names the mailbox parameter to set. Only that
                                ' one key is passed, so other CAS settings on the target are not
                                ' included in the request.
                                Dim args As New Dictionary(Of String, Object)
                                args.Add("ImapEnabled", enabled)
                                Try
                                    ' The call authenticates with the Office 365 admin credentials
                                    ' stored in the package's TargetOffice365Info.
                                    Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                                Catch ex As Exception
                                    ' The exception is logged and not rethrown, so one failed
                                    ' feature does not stop the POP3, ActiveSync, MAPI and OWA
                                    ' steps.
                                    ErrorEvent(Selection, "Error setting IMAP4 enabled value at target Office 365 user. You will need to set this value yourself.", ex, True)
                                End Try
                            End If
                        End If
                    Else
                        StatusEvent(Selection, "Exchange 5.5 does not support per-user IMAP access.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    End If
                ' Off and On ignore the source object completely and force the value on the
                ' target.
                Case UIOptionsSet.Off
                    StatusEvent(Selection, "Setting the target mailboxes IMAP4 feature to Disabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("ImapEnabled", False)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting IMAP4 enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
                Case UIOptionsSet.On
                    StatusEvent(Selection, "Setting the target mailboxes IMAP4 feature to Enabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("ImapEnabled", True)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting IMAP4 enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
            End Select
            'POP3
            Select Case _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetPOP3Access
                ' POP3 follows the same rules as IMAP4: the first "POP3"-prefixed protocolSettings
                ' entry is used, and an empty or "1" second field counts as enabled. The value is
                ' sent under the "PopEnabled" key.
                Case UIOptionsSet.PlugIn_Specific
                    If _MigrationPackage.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange_5_5 Then
                        'this seeting if it exists on source will only be copied if Exchange version is 2000 or higher
                        If PropExists(srcDE, "protocolSettings") Then
                            Dim srcSettings() As String = GetStringArray(srcDE, "protocolSettings")
                            Dim foundPOP3 As Boolean = False
                            Dim enabled As Boolean = False
                            For j As Integer = 0 To srcSettings.Length - 1
                                ' The scan stops at the first entry whose text begins with "POP3",
                                ' so any later POP3 entries are ignored.
                                If srcSettings(j).StartsWith("POP3") Then
                                    StatusEvent(Selection, "Source object's POP3 settings are: " & srcSettings(j), True, 200, Nothing)
                                    Dim sVals() As String = srcSettings(j).Split("§")
                                    ' "POP3§1" and "POP3§" both give enabled = True, while
                                    ' "POP3§0" gives False.
                                    If String.IsNullOrEmpty(sVals(1)) OrElse sVals(1) = "1" Then
                                        enabled = True
                                    End If
                                    foundPOP3 = True
                                    Exit For
                                End If
                            Next
                            If Not foundPOP3 Then
                                StatusEvent(Selection, "Source object does not have a value for POP3 feature...nothing to copy", True, 200, Nothing)
                            Else
                                StatusEvent(Selection, "Source object's POP3 feature has been determined and will be set to Enabled=" & enabled.ToString, True, 200, Nothing)
                                Dim args As New Dictionary(Of String, Object)
                                args.Add("PopEnabled", enabled)
                                Try
                                    Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                                Catch ex As Exception
                                    ErrorEvent(Selection, "Error setting POP3 enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                                End Try
                            End If
                        End If
                    Else
                        StatusEvent(Selection, "Exchange 5.5 does not support per-user POP3 access.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    End If
                Case UIOptionsSet.Off
                    StatusEvent(Selection, "Setting the target mailboxes POP3 feature to Disabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("PopEnabled", False)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting POP3 enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
                Case UIOptionsSet.On
                    StatusEvent(Selection, "Setting the target mailboxes POP3 feature to Enabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("PopEnabled", True)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting POP3 enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
            End Select
            'EAS
            Select Case _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetEASAccess
                ' ActiveSync is read from the integer property msExchOmaAdminWirelessEnable
                ' instead of protocolSettings. It is copied only when the source is neither
                ' Exchange 5.5 nor Exchange 2000 and the package's target version is not Exchange
                ' 2000.
                Case UIOptionsSet.PlugIn_Specific
                    If _MigrationPackage.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange_5_5 Then
                        'this seeting only works on Exchange 2000 or higher as targets
                        If _MigrationPackage.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange_2000 Then
                            If _MigrationPackage.MigrationType.TargetExchangeVersion <> MigrationType.ExchangeVersion.Exchange_2000 Then
                                ' If the property is absent, nothing is sent and the target keeps
                                ' its current ActiveSync state.
                                If PropExists(srcDE, "msExchOmaAdminWirelessEnable") Then
                                    Dim easVal As Integer = GetInt32Prop(srcDE, "msExchOmaAdminWirelessEnable")

                                    ' Only zero and bit value 4 decide the outcome. A value of 0
                                    ' gives True. A value with bit 4 set (4, 5, 7 or 12) gives
                                    ' False. Any other non-zero value without that bit (1, 2, 3 or
                                    ' 8) reaches the final Else branch and also gives True.
                                    If easVal = 0 Then
                                        'EAS enabled
                                        StatusEvent(Selection, "Source object's Active Synch feature has been determined and will be set to Enabled=TRUE", True, 200, Nothing)
                                        Dim args As New Dictionary(Of String, Object)
                                        args.Add("ActiveSyncEnabled", True)
                                        Try
                                            Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                                        Catch ex As Exception
                                            ErrorEvent(Selection, "Error setting ActiveSync enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                                        End Try
                                    ElseIf (easVal And 4) = 4 Then
                                        'EAS disabled
                                        StatusEvent(Selection, "Source object's Active Synch feature has been determined and will be set to Enabled=FALSE", True, 200, Nothing)
                                        Dim args As New Dictionary(Of String, Object)
                                        args.Add("ActiveSyncEnabled", False)
                                        Try
                                            Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                                        Catch ex As Exception
                                            ErrorEvent(Selection, "Error setting ActiveSync enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                                        End Try
                                    Else
                                        'EAS enabled
                                        StatusEvent(Selection, "Source object's Active Synch feature has been determined and will be set to Enabled=TRUE", True, 200, Nothing)
                                        Dim args As New Dictionary(Of String, Object)
                                        args.Add("ActiveSyncEnabled", True)
                                        Try
                                            Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                                        Catch ex As Exception
                                            ErrorEvent(Selection, "Error setting ActiveSync enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                                        End Try
                                    End If
                                Else
                                    StatusEvent(Selection, "Source object does not contain a value for ActiveSync...nothing to copy.", True, 200, Nothing)
                                End If
                            Else
                                ' This branch is reached when the source passed the version checks
                                ' but the package's target version is Exchange 2000.
                                StatusEvent(Selection, "Exchange 2000 does not support ActiveSync.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                            End If
                        Else
                            StatusEvent(Selection, "The source Exchange 2000 environment does not support ActiveSync.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                        End If
                    Else
                        StatusEvent(Selection, "Exchange 5.5 does not support ActiveSync.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    End If
                Case UIOptionsSet.Off
                    StatusEvent(Selection, "Setting the target mailboxes Active Synch feature to Disabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("ActiveSyncEnabled", False)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting ActiveSync enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
                Case UIOptionsSet.On
                    StatusEvent(Selection, "Setting the target mailboxes Active Synch feature to Enabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("ActiveSyncEnabled", True)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting ActiveSync enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
            End Select
            ''MAPI
            Select Case _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetMapiAccess
                ' MAPI uses the same parsing as IMAP4 and POP3. The first protocolSettings entry
                ' beginning with "MAPI" is used, and an empty or "1" second field counts as
                ' enabled. The value is sent under "MAPIEnabled".
                Case UIOptionsSet.PlugIn_Specific
                    If _MigrationPackage.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange_5_5 Then
                        'this setting is only settable via LDAP on Exchange 2000 or higher source system
                        If PropExists(srcDE, "protocolSettings") Then
                            Dim srcSettings() As String = GetStringArray(srcDE, "protocolSettings")
                            Dim foundMapi As Boolean = False
                            Dim enabled As Boolean = False
                            For j As Integer = 0 To srcSettings.Length - 1
                                If srcSettings(j).StartsWith("MAPI") Then
                                    StatusEvent(Selection, "Source object's MAPI settings are: " & srcSettings(j), True, 200, Nothing)
                                    Dim sVals() As String = srcSettings(j).Split("§")
                                    ' "MAPI§1" and "MAPI§" give True, while "MAPI§0" leaves
                                    ' enabled False.
                                    If String.IsNullOrEmpty(sVals(1)) OrElse sVals(1) = "1" Then
                                        enabled = True
                                    End If
                                    foundMapi = True
                                    Exit For
                                End If
                            Next
                            If Not foundMapi Then
                                StatusEvent(Selection, "Source object does not have a value for MAPI feature...nothing to copy", True, 200, Nothing)
                            Else
                                StatusEvent(Selection, "Source object's MAPI feature has been determined and will be set to Enabled=" & enabled.ToString, True, 200, Nothing)
                                Dim args As New Dictionary(Of String, Object)
                                args.Add("MAPIEnabled", enabled)
                                Try
                                    Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                                Catch ex As Exception
                                    ErrorEvent(Selection, "Error setting MAPI enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                                End Try
                            End If
                        End If
                    Else
                        StatusEvent(Selection, "Exchange 5.5 does not support per-user MAPI access.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                    End If
                Case UIOptionsSet.Off
                    StatusEvent(Selection, "Setting the target mailboxes MAPI feature to Disabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("MAPIEnabled", False)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting MAPI enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
                Case UIOptionsSet.On
                    StatusEvent(Selection, "Setting the target mailboxes MAPI feature to Enabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("MAPIEnabled", True)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting MAPI enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
            End Select
            'OWA
            Select Case _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.SetOutlookAnywhere
                ' OWA is handled differently from the other protocol loops. The scan has no Exit
                ' For, so every entry is examined. enabledOWA is only ever set to True, so once
                ' any OWA entry yields enabled, a later OWA entry cannot clear it. Entries
                ' starting with "HTTP" are written to the status log.
                Case UIOptionsSet.PlugIn_Specific
                    If _MigrationPackage.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange_5_5 Then
                        'this setting is settable on target Exchange 2000 or greater
                        If PropExists(srcDE, "protocolSettings") Then
                            Dim sourceSettings() As String = GetStringArray(srcDE, "protocolSettings")
                            Dim foundOWA As Boolean = False
                            Dim enabledOWA As Boolean = False
                            For j As Integer = 0 To sourceSettings.Length - 1
                                If sourceSettings(j).StartsWith("OWA") Then
                                    StatusEvent(Selection, "Source object's OWA Access feature is:  " & sourceSettings(j), True, 200, Nothing)
                                    Dim sVals() As String = sourceSettings(j).Split("§")
                                    ' "OWA§1" or "OWA§" set enabledOWA to True. "OWA§0" leaves it
                                    ' at its earlier value, which is False unless an earlier OWA
                                    ' entry already set it.
                                    If String.IsNullOrEmpty(sVals(1)) OrElse sVals(1) = "1" Then
                                        'enabled; Nonexistant value is assumed to be enabled
                                        enabledOWA = True
                                    End If
                                    foundOWA = True
                                ElseIf sourceSettings(j).StartsWith("HTTP") Then
                                    StatusEvent(Selection, "Source object's HTTP Access feature is:  " & sourceSettings(j), True, 200, Nothing)
                                    Dim sVals() As String = sourceSettings(j).Split("§")
                                    If Not String.IsNullOrEmpty(sVals(1)) Then
                                        If sVals(1) = "1" Then
                                        End If
                                    End If
                                End If
                            Next
                            ' When no OWA entry exists, no SetCASMailbox call is made, and the
                            ' target's OWA setting is left as it is.
                            If Not foundOWA Then
                                enabledOWA = True
                                StatusEvent(Selection, "Source object does not have a value for the OWA feature...nothing to copy", True, 200, Nothing)
                            Else
                                StatusEvent(Selection, "Source object's OWA feature has been determined and will be set to Enabled=" & enabledOWA.ToString, True, 200, Nothing)
                                Dim args As New Dictionary(Of String, Object)
                                args.Add("OWAEnabled", enabledOWA)
                                Try
                                    Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                                Catch ex As Exception
                                    ErrorEvent(Selection, "Error setting OWA enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                                End Try
                            End If
                        End If
                    Else
                        ' Return leaves the whole method. Because OWA is the last feature handled,
                        ' no other feature is skipped by it.
                        StatusEvent(Selection, "Exchange 5.5 does not support Outlook Web Access.  Requested operation to copy this setting will be ignored.", True, 200, Nothing)
                        Return
                    End If
                ' As with the other features, Off and On send the forced value regardless of the
                ' source.
                Case UIOptionsSet.Off
                    StatusEvent(Selection, "Setting the target mailboxes OWA feature to Disabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("OWAEnabled", False)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting OWA enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
                Case UIOptionsSet.On
                    StatusEvent(Selection, "Setting the target mailboxes OWA feature to Enabled, per UI setting", True, 200, Nothing)
                    Dim args As New Dictionary(Of String, Object)
                    args.Add("OWAEnabled", True)
                    Try
                        Ellerix365Proxy.SetCASMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, msolUser.ID, args)
                    Catch ex As Exception
                        ErrorEvent(Selection, "Error setting OWA enabled value at target Office365 user. You will need to set this value yourself.", ex, True)
                    End Try
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Runs the setup sequence only while ObjectIsNEw is True, and clears that ByRef flag once the
    ''' sequence and the data-file write have completed. shouldReturn is reset on entry and set True
    ''' only when an Office 365 target mailbox has no TargetLegacyExchangeDN yet. In that case the
    ''' method returns TargetMailboxNotReady and leaves ObjectIsNEw True, so a later call starts the
    ''' sequence again.
    ''' </summary>
    Private Function DoNewObjectandEmailAddresses(ByVal Selection As MigrationSelection, ByRef ObjectIsNEw As Boolean, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False
        If Not ObjectIsNEw Then
            Return RunState.Failed
        End If
        ' When the ForceIntraOrg application setting reads True, the whole sequence is skipped: no
        ' features, addresses or data-file flag are set, and ObjectIsNEw stays True.
        If ObtainAppSetting("ForceIntraOrg", AppSettingType.Boolean, "Control", False, "") = False Then
            ' The logging, AD preservation and storage-limit steps apply only to targets that are
            ' not Office 365 based.
            If Not MigrationPackage.IsOffice365BasedTarget Then
                'pre mailbox configuration settings stuff
                Try
                    ' The property snapshot is logged for diagnosis only. Any exception while
                    ' building it is ignored, so a formatting problem cannot stop the migration.
                    StatusEvent(Selection, "Target Account properties prior to content (MAPI) migration are as follows..." & vbCrLf & vbCrLf & EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentDirectoryObject) & vbCrLf & vbCrLf, True, 7, Nothing)
                Catch ex As Exception

                End Try
                If Not _MigrationPackage.MigrationType.IntraOrgMigration Then
                    'if we are not doing an intraorg migration we will preserve the SMTP proxy and the Legacy DN
                    StartADSettings(Selection)
                End If

                If _MigrationPackage.MigrationType.IntraOrgMigration Then
                    ' The storage-limits option is forced Off on the shared package settings
                    ' before SetStorageLimits runs. The change is not made on a per-selection
                    ' copy, so later code in this package that reads the option sees Off.
                    _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits.UISetting = UISizeLimitOption.Off
                    SetStorageLimits(Selection.TargetRecipient.CurrentDirectoryObject, Selection.SourceRecipient.CurrentDirectoryObject)
                End If
            End If
            'I'm putting this here so that it is done regardless of migration type, because I want these features
            '        config information here no matter what
            DoOffice365MailFeatures(Selection)
            ' DoOffice365MailFeatures has already run by this point, for every migration type. SOB
            ' delegates are processed only for migrations that are not intra-org.
            If Not _MigrationPackage.MigrationType.IntraOrgMigration Then
                DoSOBDelegates(Selection)
            End If
            ' Identity data is preserved for every migration type, and before the Office 365
            ' readiness check below. If that check fails, this step and the earlier ones have
            ' already run and will run again on the next call.
            PreserveIdentityData(Selection)


            ' A single list collects the addresses produced by the following steps. It is sent
            ' once, as an array, to DoEmailAddressMigration.
            Dim processEmailAddressModificationList As New List(Of String)
            If MigrationPackage.IsOffice365BasedTarget Then
                ' The target's legacy DN must already be populated before address work can start.
                ' An empty value means the Office 365 mailbox is not provisioned yet, and the
                ' method stops here without writing the data-file flag.
                If Selection.TargetRecipient.TargetLegacyExchangeDN = String.Empty Then
                    shouldReturn = True
                    Return RunState.TargetMailboxNotReady
                End If
            End If
            ' Runs for every migration type. It receives the shared list so that its addresses
            ' travel in the same DoEmailAddressMigration call.
            DoMigration_PreserveOriginalLegacyExchangeDN(Selection, processEmailAddressModificationList)

            If Not _MigrationPackage.MigrationType.IntraOrgMigration Then
                ' Source X500 addresses are added only when the migration is not intra-org.
                DoMigration_AddSourceX500ToTarget(Selection, processEmailAddressModificationList)
            End If

            If Not MigrationPackage.IsOffice365BasedTarget Then
                ' Existing target proxy addresses are restored only for targets that are not
                ' Office 365 based.
                DoExistingTargetProxyAddressesRestore(Selection, processEmailAddressModificationList)
            End If


            If MigrationPackage.IsOffice365BasedTarget Then
                ' Count is converted implicitly to Boolean, so any non-zero count is true. With 0
                ' entries nothing is added, and with 3 entries all three strings are appended to
                ' the list.
                If _Office365SOBs.Count Then
                    'add the proxy history to our list and send
                    processEmailAddressModificationList.AddRange(_Office365SOBs.ToArray)
                End If
            End If

            ' For intra-org migrations the list built above is never sent, although the completion
            ' flag below is still written.
            If Not _MigrationPackage.MigrationType.IntraOrgMigration Then
                DoEmailAddressMigration(Selection, processEmailAddressModificationList.ToArray)
            End If


            ' The data file sits next to the package file with its extension changed, for example
            ' "pkg.xml" becomes "pkg.dat". Existing data is loaded first so that setting this one
            ' property keeps the others when the file is rewritten. Using disposes the FileProps
            ' object.
            Using fle As New FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                fle.GetDatafromFile(False)
                fle.SetProp("EmailAddressMigrationDone", True)
                fle.WriteDataToFIle()
            End Using
            ' Clearing the ByRef flag tells the caller that this one-time sequence is complete, so
            ' a later call returns immediately.
            ObjectIsNEw = False
        End If

        Return RunState.Failed
    End Function


End Class
