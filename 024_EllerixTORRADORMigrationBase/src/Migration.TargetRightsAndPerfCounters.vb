' Assigns a resolved source Windows account rights on a migrated target mailbox, applies mailbox
' storage quotas, builds the performance-counter table a migration reads, and describes the
' storage group that holds a mailbox store. Rights assignment branches on the target Exchange
' version: newer targets grant full access through a remote PowerShell helper, while the Exchange
' 2000/2003 path edits the target's security descriptor and DACL directly in Active Directory.
' Counters come from the shared ReturnCounters, which fills a Hashtable through
' FetchConsoleCounter and FetchActiveCounter; GetCounters stores that table in _PerfCounters and
' sets _PerfCountersInstalled. Failures are mostly added to _Exceptions and reported through the
' status, warning and error events rather than stopping the caller.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Diagnostics
Imports System.IO
Imports System.IO.Packaging
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports Microsoft.Exchange.WebServices.Data
Imports Migration.Base.MAPI.NativeMethods
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.Exchange2003
Imports Ellerix.PreMigrationHelper
Imports Ellerix.TORRADORMigration.Common
Imports Ellerix.MMMVMwareSupport
imports Ellerix.MimOnline
imports System.Text.RegularExpressions
Imports Ellerix.TORRADORCommon.IdentityHelper
Imports System.Data
Imports System.DirectoryServices.ActiveDirectory
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Xml.XPath
Imports System.Security
Imports Microsoft.Win32
Imports Ellerix.TORRADORCommon.TORRADORPowershellHelper
Imports Ellerix.TORRADORCommon.Migration365

Partial Public Class Migration : Implements IDisposable

#Region "MigrationState"
#Region "FIELDS"

#End Region
#End Region

    ''' <summary>
    ''' Runs only when source-account rights are requested, or when the source is a 5.5 recipient
    ''' and associated mailboxes are created; AndAlso binds tighter than OrElse, so the 5.5 check
    ''' and CreateAssociatedMailboxes pair up. An unresolved trustee ends in an exception rather
    ''' than a silent skip. UseThisTrusteeForAssignment, when not empty, replaces the resolved
    ''' trustee at assignment time.
    ''' </summary>
    Private Sub DoTargetRightsAssigment(ByVal Selection As DomainObjects.MigrationSelection, ByVal SourceEnviron As DomainObjects.ADEnvironment, Optional ByVal UseThisTrusteeForAssignment As String = "")
        Dim sourceTrustee As String = String.Empty
        If _MigrationPackage.UISettings.UIMigrationOptions.AssignSourceWindowsAccountRighttoTarget OrElse _
            DirectCast(Selection.SourceRecipient, DomainObjects.Recipient).Is55Recipient AndAlso _MigrationPackage.UISettings.UIMigrationOptions.CreateAssociatedMailboxes Then
            StatusEvent(Selection, STR_StartingMailboxRightsAssignment, True)

            Try
                '//for migration 2 AD, post SIDHistory change role change (5.0 build 2878) target rights assignment will happen for Source
                '//windows account
                sourceTrustee = _Ex2003Helper.GetTrusteFromDirectoryEntry(Selection.SourceRecipient.CurrentDirectoryObject, IIf(_MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55, True, False))
            Catch e As Exception
                ' A failed lookup is reported per source version, recorded, and leaves
                ' sourceTrustee empty, so control reaches the unresolved-trustee exception further
                ' down.
                If _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55 Then
                    Me.StatusEvent(Selection, "No Primary windows NT account found on source object. Therefore, no attempt will be made to set additional mailbox rights on the target", False, 676)
                Else
                    WarningEvent("Failed to resovle source user SID values.  Make sure the user " & WindowsIdentity.GetCurrent().Name & " has administrative permission to the source domain and that a trust releationship exists" & vbCrLf & "Exception: " & e.Message, 434)
                End If
                _Exceptions.Add(e)

                Me.ErrorEvent(Selection, "Error resolving truste on source object", e)
                sourceTrustee = String.Empty
            End Try
            If sourceTrustee <> String.Empty Then
                StatusEvent(Selection, "The source windows account has been resolved to " & sourceTrustee & ".", True)
                '// Apply Ex 2007 permission options
                If Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$|2007$") Then ''Only go down this path if we're using powershell...set the property the ex2003 way...set it on mailbox create
                    ' Proceeds when linked mailboxes are off, or when they are on and this run
                    ' newly created the mailbox; an existing merged mailbox under linked mode gets
                    ' no new rights.
                    If (_MigrationPackage.UISettings.UIMigrationOptions.CreateLinkedMailboxes AndAlso _
                    Selection.MailboxMergeState = EnumAndConstant.MailboxState.NewlyCreated) OrElse Not (_MigrationPackage.UISettings.UIMigrationOptions.CreateLinkedMailboxes) Then
                        Dim vValues As Object = Nothing

                        ' The target's "c" value is saved in vValues and cleared before granting
                        ' rights; every later exit path (failure, success, exception) writes it
                        ' back from vValues. Errors here are recorded and ignored, leaving vValues
                        ' Nothing, which disables the restores.
                        Try
                            If Not EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "c", vbCr) = "" Then
                                vValues = GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "c", vbCr)
                                Selection.TargetRecipient.CurrentDirectoryObject.Properties("c").Clear()
                                Selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()
                            End If
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                            '//ignore errors
                        End Try
                        Try
                            Dim setExchangeAttributesFailedMsg = String.Empty
                            If UseThisTrusteeForAssignment <> String.Empty Then
                                sourceTrustee = UseThisTrusteeForAssignment
                                StatusEvent(Selection, "Adding existing associated external account " & sourceTrustee & " as associated external account on target", True)
                            Else
                                StatusEvent(Selection, "Adding source windows account " & sourceTrustee & " as associated external account on target", True)
                            End If

                            ' Stays False when the target version equals Exchange2003OrLater, so
                            ' that case falls into the failure branch below.
                            Dim setState As Boolean = False

                            'we could be creating a linked mailbox IF an error occurs with the enable
                            If Not _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2003OrLater Then
                                ' A runspace that is not Opened is disposed and rebuilt before
                                ' use; if the rebuild reports it cannot reconnect, the grant is
                                ' abandoned with an exception.
                                If _Exchange10Helper.Runstate <> System.Management.Automation.Runspaces.RunspaceState.Opened Then
                                    Try
                                        _Exchange10Helper.Dispose()
                                        _Exchange10Helper = Nothing
                                    Catch
                                        'no exceptions to hide
                                    End Try
                                    Dim bCannotReconnect As Boolean = False
                                    DoMigration_SetupRemoteTargetPowerShell(Selection, bCannotReconnect)
                                    If bCannotReconnect Then
                                        Throw New Exception("The Exchange 2010 remote powershell instance is no longer valid and a new instance could not be established.")
                                    End If
                                End If
                                setState = _Exchange10Helper.SetMailboxRight_FullAccess(Selection.TargetRecipient.TargetDN, sourceTrustee)
                            End If

                            '//if setState = false then exception
                            If Not setState Then
                                Try
                                    If Not vValues Is Nothing Then
                                        SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "c", vValues, True)
                                    End If
                                Catch ex As Exception
                                    _Exceptions.Add(ex)
                                    '//ignore errors
                                End Try

                                Throw New Exception(setExchangeAttributesFailedMsg)
                            End If

                            Try
                                If Not vValues Is Nothing Then
                                    SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "c", vValues, True)
                                End If
                            Catch ex As Exception
                                _Exceptions.Add(ex)
                                '//ignore errors

                            End Try
                            StatusEvent(Selection, "Completed adding " & sourceTrustee & STR_WithFullMailboxRightsToTheTargetExchange2007Mail, True)
                        Catch ex As Exception
                            Try
                                If Not vValues Is Nothing Then
                                    SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "c", vValues, True)
                                End If
                            Catch exp As Exception
                                _Exceptions.Add(exp)
                            End Try
                            Throw ex
                        End Try
                    End If
                Else
                    ' Exchange 2000/2003 path: the mailbox must be ready for the COM-based rights
                    ' call, then the security descriptor is set and the DACL is checked for the
                    ' four trustee rules.
                    Try
                        '//need to test the state to assure it is EXMRDYWNT else the following COM call will fail.
                        Exchange2003Administration.TestExchange2003MailboxRightCDOEXMReady(Selection.TargetRecipient.CurrentDirectoryObject)
                        ' Here the override trustee applies only when associated mailboxes are
                        ' being created, unlike the newer-version path, which applies it whenever
                        ' it is given.
                        If _MigrationPackage.UISettings.UIMigrationOptions.CreateAssociatedMailboxes AndAlso UseThisTrusteeForAssignment <> String.Empty Then
                            sourceTrustee = UseThisTrusteeForAssignment
                            StatusEvent(Selection, "Adding existing " & sourceTrustee & " as associated external account on target", True)
                        Else
                            StatusEvent(Selection, "Adding " & sourceTrustee & STR_WithFullMailboxRightsToTheTargetExchange20002003, True)
                        End If
                        Dim setExchangeAttributesFailedMsg As String = Nothing

                        If _Ex2003Helper.SetMsExchangeSecurityDescriptor_FullMailboxRights(Selection.TargetRecipient.CurrentDirectoryObject, sourceTrustee, _MigrationPackage.UISettings.UIMigrationOptions.CreateAssociatedMailboxes, setExchangeAttributesFailedMsg) Then
                            ' Limiting SecurityMasks to Dacl makes the following ObjectSecurity
                            ' read and write carry only the DACL, not owner, group or SACL.
                            Selection.TargetRecipient.CurrentDirectoryObject.Options.SecurityMasks = SecurityMasks.Dacl
                            Dim objectSecurity As ActiveDirectorySecurity = Selection.TargetRecipient.CurrentDirectoryObject.ObjectSecurity
                            ' Only explicit rules are read (includeExplicit True, includeInherited
                            ' False), with identities given as NTAccount names so they can be
                            ' compared to the trustee string.
                            Dim acrRules As AuthorizationRuleCollection = objectSecurity.GetAccessRules(True, False, GetType(NTAccount))
                            Dim ReadACEGuid As Guid = New Guid("77b5b886-944a-11d1-aebd-0000f80367c1")
                            Dim CrossMailEnableGuid As Guid = New Guid("ab721a54-1e2f-11d0-9819-00aa0040529b")
                            Dim SendAsGuid As Guid = New Guid("ab721a56-1e2f-11d0-9819-00aa0040529b")
                            Dim FoundReadACE As Boolean = False
                            Dim FoundWriteACE As Boolean = False
                            Dim FoundSelfGrantAccess As Boolean = False
                            Dim FoundSelfSendAs As Boolean = False

                            ' Each Allow rule for the trustee, compared case-insensitively, marks
                            ' which of the four grants already exist; the ReadACEGuid rule can
                            ' satisfy both the read and write flags.
                            For Each rule As ActiveDirectoryAccessRule In acrRules
                                If rule.IdentityReference.Value.Equals(sourceTrustee, StringComparison.OrdinalIgnoreCase) Then
                                    If rule.AccessControlType = AccessControlType.Allow Then
                                        If rule.ObjectType = ReadACEGuid Then
                                            If (rule.ActiveDirectoryRights And ActiveDirectoryRights.ReadProperty) = ActiveDirectoryRights.ReadProperty Then
                                                FoundReadACE = True
                                            End If
                                            If (rule.ActiveDirectoryRights And ActiveDirectoryRights.WriteProperty) = ActiveDirectoryRights.WriteProperty Then
                                                FoundWriteACE = True
                                            End If
                                        ElseIf rule.ObjectType = CrossMailEnableGuid Then
                                            If (rule.ActiveDirectoryRights And ActiveDirectoryRights.ExtendedRight) = ActiveDirectoryRights.ExtendedRight Then
                                                FoundSelfGrantAccess = True
                                            End If
                                        ElseIf rule.ObjectType = SendAsGuid Then
                                            If (rule.ActiveDirectoryRights And ActiveDirectoryRights.ExtendedRight) = ActiveDirectoryRights.ExtendedRight Then
                                                FoundSelfSendAs = True
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                            ' Only missing rules are added, so rerunning the assignment does not
                            ' duplicate rules. Both property-set rules use ReadACEGuid, one with
                            ' Read and one with Write access, and all four inherit with
                            ' ActiveDirectorySecurityInheritance.All.
                            Dim acc As NTAccount = New NTAccount(sourceTrustee)
                            If Not FoundReadACE Then objectSecurity.AddAccessRule(New PropertySetAccessRule(acc, AccessControlType.Allow, PropertyAccess.Read, ReadACEGuid, ActiveDirectorySecurityInheritance.All))
                            If Not FoundWriteACE Then objectSecurity.AddAccessRule(New PropertySetAccessRule(acc, AccessControlType.Allow, PropertyAccess.Write, ReadACEGuid, ActiveDirectorySecurityInheritance.All))
                            If Not FoundSelfGrantAccess Then objectSecurity.AddAccessRule(New ExtendedRightAccessRule(acc, AccessControlType.Allow, CrossMailEnableGuid, ActiveDirectorySecurityInheritance.All))
                            If Not FoundSelfSendAs Then objectSecurity.AddAccessRule(New ExtendedRightAccessRule(acc, AccessControlType.Allow, SendAsGuid, ActiveDirectorySecurityInheritance.All))
                            ' Writing ObjectSecurity back and committing is what persists the
                            ' added rules; without CommitChanges they stay in the cached entry
                            ' only.
                            Selection.TargetRecipient.CurrentDirectoryObject.ObjectSecurity = objectSecurity
                            Selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()
                            StatusEvent(Selection, "Completed adding " & sourceTrustee & STR_WithFullMailboxRightsToTheTargetExchange20002003, True)
                        Else
                            ' A descriptive message becomes a warning first; the exception is
                            ' thrown even when the message is empty.
                            If Not String.IsNullOrEmpty(setExchangeAttributesFailedMsg) Then
                                WarningEvent(setExchangeAttributesFailedMsg, 2217)
                            End If
                            Throw New ActiveDirectoryOperationException(setExchangeAttributesFailedMsg)
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Else
                ' Reached when no trustee was resolved; the message text differs only by whether
                ' the source is Exchange 5.5.
                If _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55 Then
                    Throw New Exception(STR_TrusteCouldNotBeResolvedTargetRightsWereNotAssig55)
                Else
                    Throw New Exception(STR_TrusteCouldNotBeResolvedTargetRightsWereNotAssig)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the storage limits based on the UITargetProperties cached in _migrationPackage.UISettings
    ''' </summary>
    ''' <remarks>
    ''' component type: only applied on the target
    ''' </remarks>
    Private Sub SetStorageLimits(ByVal TDe As DirectoryEntry, ByVal Sde As DirectoryEntry)
        '//based on the UITargetProperties
        With _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.StorageLimits
            ' DoNotModify copies the source mailbox's own quota settings. If the source uses
            ' defaults, only mDBUseDefaults True is written; otherwise the three limits are copied
            ' and mDBUseDefaults is written False last. A 5.5 source reads hyphenated attribute
            ' names, and its hard limit comes from "DXA-Task".
            If .UISetting = UISizeLimitOption.DoNotModify Then
                If _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55 Then
                    If GetProp(Sde, "mDB-Use-Defaults", True) = True Then
                        SetProp(TDe, "mDBUseDefaults", True, True)
                    Else
                        SetProp(TDe, "mDBStorageQuota", GetProp(Sde, "mDB-Storage-Quota", True), False)
                        SetProp(TDe, "mDBOverQuotaLimit", GetProp(Sde, "mDB-Over-Quota-Limit", True), False)
                        SetProp(TDe, "mDBOverHardQuotaLimit", GetProp(Sde, "DXA-Task", True), False)
                        SetProp(TDe, "mDBUseDefaults", False, True)
                    End If
                Else
                    'Exchange 2003 or later, so we can grab it directly here
                    If GetProp(Sde, "mDBUseDefaults", True) = True Then
                        SetProp(TDe, "mDBUseDefaults", True, True)
                    Else
                        SetProp(TDe, "mDBStorageQuota", GetProp(Sde, "mDBStorageQuota", True), False)
                        SetProp(TDe, "mDBOverQuotaLimit", GetProp(Sde, "mDBOverQuotaLimit", True), False)
                        SetProp(TDe, "mDBOverHardQuotaLimit", GetProp(Sde, "mDBOverHardQuotaLimit", True), False)
                        SetProp(TDe, "mDBUseDefaults", False, True)
                    End If
                End If
            ' UseDefault writes mDBUseDefaults True unless the "DoNotModifyMDBUseDefaults" setting
            ' in the Control section is True; the setting defaults to False.
            ElseIf .UISetting = UISizeLimitOption.UseDefault Then
                If Not HelperClass.ObtainAppSetting("DoNotModifyMDBUseDefaults", HelperClass.AppSettingType.Boolean, "Control", False, "") Then '//ability to turn off setting the mDBUseDefaults attribute during migration
                    SetProp(TDe, "mDBUseDefaults", True, True)
                End If
            ' CustomSettings writes only the limits whose flags are on and always writes
            ' mDBUseDefaults False. CInt converts the KB value, e.g. IssueWarningAtKB 2048000
            ' stores 2048000; a value beyond Int32 range raises OverflowException.
            ElseIf .UISetting = UISizeLimitOption.CustomSettings Then
                If .IssueWarning Then
                    SetProp(TDe, "mDBStorageQuota", CInt(.IssueWarningAtKB), False)
                End If
                If .ProhibitSend Then
                    SetProp(TDe, "mDBOverQuotaLimit", CInt(.ProhibitSendAtKB), False)
                End If
                If .ProhibitSendAndReceive Then
                    SetProp(TDe, "mDBOverHardQuotaLimit", CInt(.ProhibitSendAndReceiveAtKB), False)
                End If
                SetProp(TDe, "mDBUseDefaults", False, True)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Returns counter objects keyed by counter name, or an empty table when the general category
    ''' does not exist or any step throws; a partial table is never returned. HostName empty means
    ''' the local machine.
    ''' </summary>
    Public Shared Function ReturnCounters(ByVal InstanceName As String, ByVal IsOem As Boolean, Optional ByVal HostName As String = "", Optional ByVal AsReadOnly As Boolean = False) As Hashtable
        Dim AllCounters As New Hashtable
        Try
            If PerformanceCounterCategory.Exists(PerfCategory_General(IsOem)) Then
                ' The named mutex is held while every counter is created, serializing this work
                ' with other holders of the same name.
                Using mtx As New EllerixMutex("Ellerix.Install.PerfCounters")
                    '//queue size
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalUsers, AsReadOnly, HostName)
                    '//failed users
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalFailed, AsReadOnly, HostName)
                    ' The general counters have no instance; each is added once under its counter
                    ' name.
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalMessages, AsReadOnly, HostName)
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalThreads, AsReadOnly, HostName)
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalSize, AsReadOnly, HostName)
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalScripts, AsReadOnly, HostName)
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounterGBperHr, AsReadOnly, HostName)
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalSkipMessages, AsReadOnly, HostName)
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalPending, AsReadOnly, HostName)
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalProvisioned, AsReadOnly, HostName)
                    FetchConsoleCounter(AllCounters, IsOem, PerfCounter_TotalLicenses, AsReadOnly, HostName)

                    '//Now fetch the Active scripts counters
                    FetchActiveCounter(AllCounters, IsOem, PerfCounterMessagesPerSec, InstanceName, AsReadOnly, HostName)
                    ' Each performance counter is added for InstanceName and, unless that is
                    ' "_Total", again under its name plus "_Total"; a duplicate key from
                    ' Hashtable.Add throws and empties the whole result.
                    FetchActiveCounter(AllCounters, IsOem, PerfCounter_MessagesMigrated, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounter_MessagesSkipped, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounter_TotalItems, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounterMbitsrSec, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounter_TotalSizeBytes, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounter_TotalSizeMB, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounter_TotalSizeMBMigrated, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounter_TotalSizeBytesMigrated, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounterKBitsPerSec, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounterBitsPerSec, InstanceName, AsReadOnly, HostName)
                    FetchActiveCounter(AllCounters, IsOem, PerfCounter_PercentComplete, InstanceName, AsReadOnly, HostName)
                End Using
            End If
        Catch ex As Exception
            AllCounters = New Hashtable
        End Try
        Return AllCounters
    End Function

    ''' <summary>
    ''' Creates an instance-less counter in the general category. Locally it is opened writable and
    ''' then ReadOnly is set from IsReadOnly; remotely the machine-name constructor is used. A name
    ''' already in the table is skipped, and a null table or empty name does nothing.
    ''' </summary>
    Public Shared Sub FetchConsoleCounter(ByRef ReturnCounters As Hashtable, ByVal IsOem As Boolean, ByVal CounterName As String, ByVal IsReadOnly As Boolean, Optional ByVal Hostname As String = "")
        If ReturnCounters IsNot Nothing AndAlso Not String.IsNullOrEmpty(CounterName) Then
            Dim pc As PerformanceCounter = Nothing
            If String.IsNullOrEmpty(Hostname) Then
                pc = New PerformanceCounter(PerfCategory_General(IsOem), CounterName, "", False)
            Else
                pc = New PerformanceCounter(PerfCategory_General(IsOem), CounterName, "", Hostname)
            End If
            If pc IsNot Nothing Then
                pc.ReadOnly = IsReadOnly
                If Not ReturnCounters.ContainsKey(CounterName) Then
                    ReturnCounters.Add(CounterName, pc)
                End If
                pc = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the counter for InstanceName and, when InstanceName is not "_Total", a second one for
    ''' "_Total" under the key suffixed with "_Total". E.g. instance "Job1" and counter "X" yield
    ''' keys "X" and "X_Total"; instance "_Total" yields only "X". Hashtable.Add throws if a key
    ''' already exists.
    ''' </summary>
    Public Shared Sub FetchActiveCounter(ByRef ReturnCounters As Hashtable, ByVal IsOem As Boolean, ByVal CounterName As String, ByVal InstanceName As String, ByVal IsReadOnly As Boolean, Optional ByVal Hostname As String = "")
        If ReturnCounters IsNot Nothing AndAlso Not String.IsNullOrEmpty(CounterName) Then
            Dim pc As PerformanceCounter = Nothing
            If String.IsNullOrEmpty(Hostname) Then
                pc = New PerformanceCounter(PerfCategory_Performance(IsOem), CounterName, InstanceName, IsReadOnly)
            Else
                pc = New PerformanceCounter(PerfCategory_Performance(IsOem), CounterName, InstanceName, Hostname)
            End If
            If pc IsNot Nothing Then
                pc.ReadOnly = IsReadOnly
                ReturnCounters.Add(CounterName, pc)
                If Not InstanceName = "_Total" Then
                    pc = Nothing
                    If String.IsNullOrEmpty(Hostname) Then
                        pc = New PerformanceCounter(PerfCategory_Performance(IsOem), CounterName, "_Total", IsReadOnly)
                    Else
                        pc = New PerformanceCounter(PerfCategory_Performance(IsOem), CounterName, "_Total", Hostname)
                    End If
                    If pc IsNot Nothing Then
                        pc.ReadOnly = IsReadOnly
                        ReturnCounters.Add(CounterName & "_Total", pc)
                    End If
                End If
                pc = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' _PerfCounters is cleared first, so on an empty result or an exception it stays empty and
    ''' _PerfCountersInstalled is False; only a non-empty table replaces it and marks the counters
    ''' installed.
    ''' </summary>
    Private Sub GetCounters(ByVal InstanceName As String, ByVal IsOem As Boolean)
        Dim LocalPerfCounters As Hashtable
        Try
            _PerfCounters.Clear()
            LocalPerfCounters = ReturnCounters(InstanceName, IsOem)
            If LocalPerfCounters IsNot Nothing Then
                If LocalPerfCounters.Count > 0 Then
                    _PerfCounters = LocalPerfCounters
                    _PerfCountersInstalled = True
                Else
                    _PerfCountersInstalled = False
                End If
            Else
                _PerfCountersInstalled = False
            End If
        Catch ex As Exception
            _Exceptions.Add(ex)
            _PerfCountersInstalled = False
        End Try
    End Sub
    ''' <summary>
    ''' Builds an ExaStorageGroup from the directory entry and attaches it as the store's
    ''' ParentStorageGroup; any failure leaves ParentStorageGroup Nothing. Before 2010 the storage
    ''' group is the database entry's parent; for 2010 or later the database entry itself is used.
    ''' </summary>
    Private Sub FillStorageGroup(ByVal OExStoreDb As ExStoreDB, Optional ByVal IsExchange2010OrHigher As Boolean = False)
        If OExStoreDb IsNot Nothing Then
            Try
                Dim TDe As DirectoryEntry 'storage group in Ex2003
                If Not IsExchange2010OrHigher Then
                    TDe = OExStoreDb.DirectoryEntry.Parent
                Else
                    TDe = OExStoreDb.DirectoryEntry
                End If
                Dim StoreGroupGuid As String = TDe.NativeGuid
                Dim OExaStorageGroup As New ExaStorageGroup
                If Not IsExchange2010OrHigher Then '//For 2010, we need a store that belongs to a database availability group
                    ' The event-source value is read only for pre-2010 storage groups; on 2010 or
                    ' later it is left unset.
                    OExaStorageGroup.msExchESEParamEventSource = EllerixADHelperClass.GetStringProp(TDe, "msExchESEParamEventSource", vbCr) '//CR is the delimeter
                End If
                OExaStorageGroup.Is2010StorageGroup = IsExchange2010OrHigher
                OExaStorageGroup.msExchESEParamLogFilePath = EllerixADHelperClass.GetStringProp(TDe, "msExchESEParamLogFilePath", vbCr) '//CR is the delimeter
                OExaStorageGroup.msExchESEParamLogFileSize = CInt(EllerixADHelperClass.GetProp(TDe, "msExchESEParamLogFileSize"))
                OExaStorageGroup.msExchESEParamSystemPath = EllerixADHelperClass.GetStringProp(TDe, "msExchESEParamSystemPath", vbCr)
                ' Boolean.TryParse leaves circular logging False when the value is missing or not
                ' "True"/"False".
                Dim ScCircularLog As String = CStr(EllerixADHelperClass.GetProp(TDe, "msExchESEParamCircularLog"))
                Boolean.TryParse(ScCircularLog, OExaStorageGroup.StorageGroupCircularLoggingEnabled)
                OExaStorageGroup.StorageGroupDN = EllerixADHelperClass.GetStringProp(TDe, "distinguishedName", vbCr)
                OExaStorageGroup.StorageGroupName = EllerixADHelperClass.GetStringProp(TDe, "adminDisplayName", vbCr)
                ' Falls back to the directory entry's Name when adminDisplayName is empty.
                If OExaStorageGroup.StorageGroupName = "" Then OExaStorageGroup.StorageGroupName = TDe.Name
                ' Unless "SkipDataBaseChecks" is True, a "% Free Space" counter is opened for the
                ' log drive on the store's owning server. The instance is the first two characters
                ' of the log path, e.g. "E:\Logs" gives "E:". A shorter path or an unreachable
                ' counter leaves LogFreeDiskSpacePC Nothing without failing the storage group.
                If HelperClass.ObtainAppSetting("SkipDataBaseChecks", HelperClass.AppSettingType.Boolean, "Control", False, "") = False Then
                    Try
                        Dim pc As New PerformanceCounter("LogicalDisk", "% Free Space", OExaStorageGroup.msExchESEParamLogFilePath.Substring(0, 2).ToString, EllerixADHelperClass.GetStringProp(OExStoreDb.GetStoreOwningServer_DirectoryEntry(), "name", vbCr))
                        OExaStorageGroup.LogFreeDiskSpacePC = pc
                    Catch ex As Exception
                        OExaStorageGroup.LogFreeDiskSpacePC = Nothing
                    End Try
                End If
                OExaStorageGroup.DirectoryEntry = TDe
                OExStoreDb.ParentStorageGroup = OExaStorageGroup
            Catch ex As Exception
                OExStoreDb.ParentStorageGroup = Nothing
            End Try
        End If
    End Sub

End Class
