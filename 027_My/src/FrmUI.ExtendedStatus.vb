' Turns extended migration status events into form updates, performance counter changes, log
' entries and saved totals. Each event carries a Hashtable in its Tag, and the table's "eventtype"
' value picks a branch: item totals, mailbox size with a target store limit check, byte and skip
' totals, per-message progress, a folder change with a console mailslot notice, or transfer rate.
' Running totals live in form fields such as _TotalItems, _TotalMigrated and _instanceName, and
' later events read them. _instanceName is filled by the size event and must be non-empty before
' the folder event sends its mailslot notice. Item and size totals are also copied onto the
' selection and into a .dat file beside the migration package, and each call that completes ends
' with the cancel check.
Imports System.ComponentModel
Imports System.Drawing.Color
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Mail
Imports ComponentFactory.Krypton.Toolkit
Imports System.Text

Imports System.Security.Principal
Imports System.Security.AccessControl
Imports Ellerix.CommonClasses
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.EllerixADHelperClass

Partial Public Class FrmUI
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm
    ''' <summary>
    ''' Both ByRef flags report back to the caller: statusIsBitsPerSecond becomes True for a rate
    ''' event, and BolDontLog becomes True for a per-message event. Neither flag is ever reset to
    ''' False here, so the caller's starting values stay unless a branch sets them.
    ''' </summary>
    Private Sub DoExtendedStatus(ByVal Status As MigrationEventStatus, selection As MigrationSelection,
                                 ByRef statusIsBitsPerSecond As Boolean, ByRef BolDontLog As Boolean)
        ' A Tag that is not a Hashtable, or a table without "eventtype", skips every branch, but
        ' DoCancelOperationCheck at the end still runs.
        If TypeOf Status.Tag Is Hashtable Then
            Dim ht As Hashtable = CType(Status.Tag, Hashtable)
            If ht.ContainsKey("eventtype") Then
                ' The value is an Object, so it is compared late-bound against each integer case.
                ' A code that matches none of the cases leaves the form and counters unchanged.
                Select Case ht("eventtype")
                    ' This event adds to the running total rather than replacing it. The size
                    ' event's "messagecount" key, further down, replaces the total outright.
                    Case 9922 'total number of item count available
                        If ht.ContainsKey("additionalitemscount") Then
                            ' A zero increment changes nothing, so the counters, label, chart and
                            ' .dat file are left alone.
                            If ht("additionalitemscount") <> 0 Then
                                If _PerfcountersInstalled Then
                                    'update perfcounters
                                    If _PerfCounters.ContainsKey(PerfCounter_TotalItems) Then
                                        ' The per-instance counter and its "_Total" companion each
                                        ' get the same increment, and each is checked separately
                                        ' in case only one is registered.
                                        _PerfCounters(PerfCounter_TotalItems).IncrementBy(ht("additionalitemscount"))
                                    End If
                                    If _PerfCounters.ContainsKey(PerfCounter_TotalItems & "_Total") Then
                                        _PerfCounters(PerfCounter_TotalItems & "_Total").IncrementBy(ht("additionalitemscount"))
                                    End If
                                End If
                                Dim incitemcount As Double = ht("additionalitemscount")
                                _TotalItems += incitemcount
                                lbltotalmessages.Text = _TotalItems.ToString
                                Try
                                    ' The label is first filled with the raw Double text and then
                                    ' reformatted with group separators, so 1234567 shows as
                                    ' "1,234,567" in a culture that groups with commas. If the
                                    ' text does not parse as a whole number, the exception is
                                    ' swallowed and the unformatted text stays.
                                    lbltotalmessages.Text = Long.Parse(lbltotalmessages.Text).ToString("N0")

                                Catch ex As Exception

                                End Try
                                ' An increment that leaves the total at or below zero still
                                ' updates the label, but it skips the chart, the selection and the
                                ' .dat file.
                                If _TotalItems > 0 Then
                                    Try
                                        DoChart(_TotalItems, 0, 0)
                                    Catch
                                    End Try

                                    ' The same total goes both to the migrated state and to the
                                    ' source recipient, so both report the same item count.
                                    selection.MigratedState.TotalMessages = _TotalItems
                                    selection.SourceRecipient.TotalItemsInMailbox = _TotalItems
                                    'write to data file
                                    Dim datFileName As String = Path.GetDirectoryName(_MigPackageFileLocation) & "\" &
                                                                Path.GetFileNameWithoutExtension(_MigPackageFileLocation) & ".dat"
                                    ' The .dat path reuses the package file's folder and base name
                                    ' with a ".dat" extension, so folder\job.ext becomes
                                    ' folder\job.dat. The file is loaded, one property is set and
                                    ' the data is written back, in that order.
                                    Using f As New FileProps(datFileName, False)
                                        f.GetDatafromFile(False)
                                        f.SetProp("TotalItems", _TotalItems)
                                        f.WriteDataToFIle()
                                    End Using
                                End If
                            End If
                        End If

                    ' The mailbox size and the message count are handled independently, so an
                    ' event may carry either key, both, or neither.
                    Case 9905 'this indicates the total size
                        If ht.ContainsKey("mailboxsize") Then
                            Try
                                ' CLng accepts any numeric Object. A value that cannot convert
                                ' jumps to the catch, which appends to UnhandledExceptions.txt,
                                ' and the code below still runs.
                                lbltotalSize.Text = CLng(ht("mailboxsize")).ToString("N0")
                                If Not _UsePlainTextLogging Then htmlLogger.LogInfo("Source mailbox data size: " & CLng(ht("mailboxsize")).ToString, False)
                                If remoteHtmlLogger IsNot Nothing Then
                                    If Not _UsePlainTextLogging Then remoteHtmlLogger.LogInfo("Source mailbox data size: " & lbltotalSize.Text, False)
                                End If
                            Catch ex As Exception
                                Try
                                    ' Each entry holds a sortable timestamp, the process name, the
                                    ' method name, the message and the stack trace. One name in
                                    ' the trace is replaced with "Application", matched
                                    ' case-insensitively.
                                    System.IO.File.AppendAllText($"{My.Application.Info.DirectoryPath}\UnhandledExceptions.txt", $"{Now:s}:: {Process.GetCurrentProcess.ProcessName} - Current Method: FrmUI.DoExtendedStatus{vbCrLf}{vbTab}{ex.Message}{vbCrLf}{Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text)}{vbCrLf}{vbCrLf}")
                                Catch
                                End Try

                            End Try
                            ' The target limit check runs unless the "SkipLimitCheckInConsole"
                            ' Control setting reads yes.
                            If HelperClass.ObtainAppSetting("SkipLimitCheckInConsole", HelperClass.AppSettingType.YesNo, "Control", False, "") = False Then
                                'Validate target mailbox size - 20 Oct 2021
                                Try
                                    ' targetMB stays Nothing, and so nothing is checked, when
                                    ' there are no target databases, when the selection is
                                    ' AssociateAndSkip, or when the merge state is anything other
                                    ' than MergeMailbox or ReprovisionandMerge.
                                    Dim targetMB As EllerixADHelper.EXStore = Nothing
                                    If _Migpackage.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases IsNot Nothing AndAlso
                            _Migpackage.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases.Count <> 0 AndAlso
                            selection.MailboxMergeState <> MailboxState.AssociateAndSkip Then

                                        If selection.MailboxMergeState = MailboxState.MergeMailbox Then
                                            ' MergeMailbox looks up the store by the target mail
                                            ' store DN, while ReprovisionandMerge uses the
                                            ' reprovision store DN instead.
                                            targetMB = FindMailboxStoreObject(selection.TargetRecipient.TargetMailStoreDN)
                                        ElseIf selection.MailboxMergeState = MailboxState.ReprovisionandMerge Then
                                            targetMB = FindMailboxStoreObject(selection.TargetRecipient.TargetReprovisionMailStoreDN)
                                        End If
                                    End If
                                    If targetMB IsNot Nothing Then
                                        'ideally the threshold setting would come from the target DB rather than from the appsettings
                                        'for now the app settings are used
                                        'With DO NOT MIGRATE OVER DAYS - if we do not skip this it prevents messages which would have been skipped under that imposed condition from being migrated - 23 Jan 2024
                                        If (_Migpackage.UISettings.UIDataMigrationOptions.DoNotMigrateMsgOverDays AndAlso _Migpackage.UseBackgroundMigrator) OrElse Not _Migpackage.UISettings.UIDataMigrationOptions.DoNotMigrateMsgOverDays Then
                                            ' The condition above skips the check only when the
                                            ' over-days option is on and the background migrator
                                            ' is off. A limit of zero is treated as unset, so no
                                            ' comparison is made.
                                            If targetMB.ProhibitSendAndReceiveLimitKB <> 0 Then
                                                'do we have a value set for the prohibit send an receive limit
                                                Dim minHold As Long = HelperClass.ObtainAppSetting("MinProhibitSendAndReceiveHoldbackPercentage", HelperClass.AppSettingType.LargeInteger, "Control", False, "")
                                                ' minHoldByte is the holdback setting, as a percentage,
                                                ' of the limit in bytes. It is then subtracted from the
                                                ' limit in bytes. With a limit of 2,097,152 KB and a
                                                ' setting of 10, minHoldByte is 214,748,364, and the
                                                ' mailbox fails above 2,147,483,648 - 214,748,364 =
                                                ' 1,932,735,284 bytes.
                                                Dim minHoldByte As Long = CLng(targetMB.ProhibitSendAndReceiveLimitKB) * 1024 * minHold \ 100
                                                'if the mb size at source is greater than the thresshold minHold
                                                If ht("mailboxsize") >
                         (targetMB.ProhibitSendAndReceiveLimitKB * 1024 - minHoldByte) Then
                                                    'we have a problem then
                                                    Dim strMsg As String = "The source mailbox size of " & lbltotalSize.Text & " exceeds the allowed limit of the target mailbox store. To prevent any message loss this mailbox has been failed. You will need to increase the Send And Receive Limit of this database or remove all limits in order to migrate this mailbox."
                                                    ' The failure text goes into the selection's own log
                                                    ' with a timestamp, and then into either the plain
                                                    ' text log or the local and remote HTML loggers.
                                                    selection.MigratedState.MigrationLogs.Add($"[{Date.Now}] {strMsg}")
                                                    If _UsePlainTextLogging Then
                                                        WriteToLog($"[{Date.Now}] {strMsg}")
                                                    Else
                                                        htmlLogger.LogError(strMsg)
                                                        If remoteHtmlLogger IsNot Nothing Then remoteHtmlLogger.LogError(strMsg)
                                                    End If
                                                    ' The flag is set on the selection before
                                                    ' cancelling, so later code can tell a limit failure
                                                    ' from a user cancel. The button is disabled so
                                                    ' cancel cannot be requested twice.
                                                    selection.FailedOnceDueToTargetLimits = True
                                                    btnCancel.Enabled = False
                                                    btnCancel.Text = "Canceled...please wait..."
                                                    _CancelRequested = True
                                                    ' Both _CancelRequested and the CancelRequested
                                                    ' event are used, covering code that polls the field
                                                    ' and code that listens for the event.
                                                    RaiseEvent CancelRequested()
                                                End If
                                            End If
                                        End If

                                    End If

                                Catch ex As Exception
                                    Try
                                        ' Any error in the lookup or the comparison is written to
                                        ' GeneralExceptions.txt and the check is dropped, so the
                                        ' counters and the .dat update still go ahead.
                                        System.IO.File.AppendAllText($"{My.Application.Info.DirectoryPath}\GeneralExceptions.txt", ex.ToString)
                                    Catch
                                    End Try

                                End Try
                            End If
                            ' The perf counter work is split into two Try blocks, so a failure on
                            ' the bytes counters does not stop the megabyte counters.
                            If _PerfcountersInstalled Then
                                'update perfcounters
                                Try
                                    If _PerfCounters.ContainsKey(PerfCounter_TotalSizeBytes) Then
                                        ' The per-instance counter is set, not incremented, so it
                                        ' shows this mailbox's size. The "_Total" counter is
                                        ' incremented so it sums across instances. The instance
                                        ' name is kept for the mailslot notice in the folder
                                        ' event.
                                        _PerfCounters(PerfCounter_TotalSizeBytes).rawvalue = CLng(ht("mailboxsize"))
                                        _instanceName =
                                            CType(_PerfCounters(PerfCounter_TotalSizeBytes), PerformanceCounter).InstanceName
                                    End If
                                    If _PerfCounters.ContainsKey(PerfCounter_TotalSizeBytes & "_Total") Then
                                        _PerfCounters(PerfCounter_TotalSizeBytes & "_Total").IncrementBy(
                                            CLng(ht("mailboxsize")))
                                    End If
                                Catch
                                End Try
                                Try
                                    ' Rounding to one decimal and then storing in a Long rounds
                                    ' again to a whole number. For example, 1,572,864 bytes gives
                                    ' 1.5 MB, which is stored as 2 because the conversion rounds
                                    ' halves to even.
                                    Dim _mbsize As Long = Math.Round(ht("mailboxsize") / 1024 / 1024, 1)
                                    If _PerfCounters.ContainsKey(PerfCounter_TotalSizeMB) Then
                                        _PerfCounters(PerfCounter_TotalSizeMB).rawvalue = _mbsize
                                    End If
                                    If _PerfCounters.ContainsKey(PerfCounter_TotalSizeMB & "_Total") Then
                                        _PerfCounters(PerfCounter_TotalSizeMB & "_Total").IncrementBy(_mbsize)
                                    End If

                                Catch
                                End Try

                            End If
                            'write to data file
                            Try
                                ' The size is written to the selection and to the .dat file. A
                                ' conversion or file failure is recorded in MigErrors and does not
                                ' propagate.
                                selection.MigratedState.TotalMailboxSize = CLng(ht("mailboxsize"))
                                selection.SourceRecipient.TotalMailboxSize = selection.MigratedState.TotalMailboxSize
                                Dim datFileName As String = Path.GetDirectoryName(_MigPackageFileLocation) & "\" &
                                                            Path.GetFileNameWithoutExtension(_MigPackageFileLocation) & ".dat"
                                Using f As New FileProps(datFileName, False)
                                    f.GetDatafromFile(False)
                                    f.SetProp("TotalMailboxSize", selection.MigratedState.TotalMailboxSize)
                                    f.WriteDataToFIle()

                                End Using
                            Catch ex As Exception
                                selection.MigratedState.MigErrors.Add(ex)
                            End Try


                        End If

                        ' Unlike the first event, this sets _TotalItems outright, but it still
                        ' increments the TotalItems perf counters. Those counters therefore add
                        ' this count on top of any earlier increments.
                        If ht.ContainsKey("messagecount") Then
                            If _PerfcountersInstalled Then
                                'update perfcounters
                                If _PerfCounters.ContainsKey(PerfCounter_TotalItems) Then

                                    _PerfCounters(PerfCounter_TotalItems).IncrementBy(ht("messagecount"))
                                End If
                                If _PerfCounters.ContainsKey(PerfCounter_TotalItems & "_Total") Then

                                    _PerfCounters(PerfCounter_TotalItems & "_Total").IncrementBy(ht("messagecount"))
                                End If
                            End If
                            Try
                                ' CInt overflows for counts above the Int32 range, and the empty
                                ' catch then leaves the label unchanged. The later CDbl conversion
                                ' is outside any Try.
                                lbltotalmessages.Text = CInt(ht("messagecount")).ToString("N0")
                                If Not _UsePlainTextLogging Then htmlLogger.LogInfo("Source mailbox item count: " & CInt(ht("messagecount")).ToString, False)
                                If remoteHtmlLogger IsNot Nothing Then
                                    If Not _UsePlainTextLogging Then remoteHtmlLogger.LogInfo("Source mailbox item count: " & lbltotalmessages.Text, False)
                                End If
                            Catch ex As Exception

                            End Try

                            Dim MessageCount As Double = CDbl(ht("messagecount"))
                            _TotalItems = MessageCount
                            ' A count of zero still resets _TotalItems to zero, but it leaves the
                            ' chart, the selection and the .dat file as they were.
                            If MessageCount > 0 Then
                                Try
                                    DoChart(_TotalItems, 0, 0)
                                Catch
                                End Try

                                selection.MigratedState.TotalMessages = MessageCount
                                selection.SourceRecipient.TotalItemsInMailbox = MessageCount
                                'write to data file
                                Dim datFileName As String = Path.GetDirectoryName(_MigPackageFileLocation) & "\" &
                                                            Path.GetFileNameWithoutExtension(_MigPackageFileLocation) & ".dat"
                                Using f As New FileProps(datFileName, False)
                                    f.GetDatafromFile(False)
                                    f.SetProp("TotalItems", MessageCount)
                                    f.WriteDataToFIle()

                                End Using
                            End If

                        End If
                    ' Both keys are read without a ContainsKey test. A missing key returns Nothing
                    ' from the Hashtable, and CLng(Nothing) is 0, so the field resets to zero.
                    Case 9919 'TOTAL SIZE OF MESSAGES MIGRATED AND SKIPPED SO FAR 01 Mar 2022
                        _bytesMigrated = CLng(ht("bytescopied"))
                        _ItemsSkipped = CLng(ht("itemsskipped"))
                    ' Each event counts exactly one migrated message. BolDontLog is set so the
                    ' caller does not log one line per message.
                    Case 9908 'this indicates message event migrated
                        BolDontLog = True
                        'We use this to tick up 9908 items migrated so far
                        BolDontLog = True
                        Try
                            _TotalMigrated += 1
                            ' The chart gets the total, the migrated count and the skipped count.
                            ' _TotalSkipped is read here but never changed in this method.
                            DoChart(_TotalItems, _TotalMigrated, _TotalSkipped)

                        Catch
                        End Try

                        selection.MigratedState.TotalMigratedMessages = _TotalMigrated
                        ' The label shows migrated plus skipped, so with 40 migrated and 2 skipped
                        ' it reads "42".
                        lblmessagesmiged.Text = (_TotalMigrated + _TotalSkipped).ToString("N0")
                        DoFolderPercentage()


                        Try
                            If _PerfcountersInstalled Then
                                'update perfcounters
                                If _PerfCounters.ContainsKey(PerfCounter_TotalSize) Then
                                    ' A missing "messagesize" converts to 0, so the counters still
                                    ' tick without adding any bytes.
                                    _PerfCounters(PerfCounter_TotalSize).IncrementBy(CLng(ht("messagesize")))

                                End If
                                If _PerfCounters.ContainsKey(PerfCounter_TotalSizeBytesMigrated) Then
                                    _PerfCounters(PerfCounter_TotalSizeBytesMigrated).IncrementBy(CLng(ht("messagesize")))
                                    _PerfCounters(PerfCounter_TotalSizeBytesMigrated & "_Total").IncrementBy(CLng(ht("messagesize")))
                                    Try
                                        ' The bytes counter's value is read back and converted to
                                        ' whole megabytes. For example, 3,145,728 bytes sets the
                                        ' MB counter to 3.
                                        Dim counterBytesMigrated As Long = _PerfCounters(PerfCounter_TotalSizeBytesMigrated).NextValue
                                        If _PerfCounters.ContainsKey(PerfCounter_TotalSizeMBMigrated) Then
                                            _PerfCounters(PerfCounter_TotalSizeMBMigrated).rawvalue = CLng(counterBytesMigrated / 1024 / 1024)

                                        End If
                                    Catch
                                    End Try
                                    Try
                                        Dim counterBytesMigrated As Long = _PerfCounters(PerfCounter_TotalSizeBytesMigrated & "_Total").NextValue
                                        If _PerfCounters.ContainsKey(PerfCounter_TotalSizeMBMigrated & "_Total") Then
                                            _PerfCounters(PerfCounter_TotalSizeMBMigrated & "_Total").rawvalue = CLng(counterBytesMigrated / 1024 / 1024)

                                        End If
                                    Catch
                                    End Try

                                End If
                                ' Each message counter below rises by exactly one per event, with
                                ' separate ContainsKey tests for the per-instance and "_Total"
                                ' counters.
                                If _PerfCounters.ContainsKey(PerfCounter_TotalMessages) Then
                                    _PerfCounters(PerfCounter_TotalMessages).Increment()

                                End If
                                If _PerfCounters.ContainsKey(PerfCounter_MessagesMigrated) Then
                                    _PerfCounters(PerfCounter_MessagesMigrated).increment()
                                End If
                                If _PerfCounters.ContainsKey(PerfCounter_MessagesMigrated & "_Total") Then
                                    _PerfCounters(PerfCounter_MessagesMigrated & "_Total").increment()
                                End If
                                If _PerfCounters.ContainsKey(PerfCounterMessagesPerSec) Then
                                    _PerfCounters(PerfCounterMessagesPerSec).increment()
                                End If
                                If _PerfCounters.ContainsKey(PerfCounterMessagesPerSec & "_Total") Then
                                    _PerfCounters(PerfCounterMessagesPerSec & "_Total").increment()
                                End If
                            End If

                        Catch ex As Exception
                            Try
                                ' Any perf counter error is appended to MigProcessExceptions.txt
                                ' with a timestamp, and the UI update below still runs.
                                FileIO.FileSystem.WriteAllText($"{My.Application.Info.DirectoryPath}\MigProcessExceptions.txt", $"{Now:s} - {ex.Message}{vbCrLf}{ex.StackTrace}{vbCrLf}{vbCrLf}", True)
                            Catch
                            End Try

                        End Try
                        'update UI title
                        BolDontLog = True
                        ' With 40 migrated, 2 skipped and 100 total, the title reads "Mailbox
                        ' Migrator Process - 42 of 100 items processed". The status bar's first
                        ' panel mirrors it.
                        Me.Text = "Mailbox Migrator Process - " & (_TotalMigrated + _TotalSkipped).ToString("N0") & " of " & _TotalItems.ToString("N0") & " items processed"

                        UltraStatusBar1.Panels(0).Text = Me.Text

                    Case 9907 'message event message starting folder 
                        Try
                            ' A new writer is created on every folder event. The notice is sent
                            ' only when the console's slot exists and the size event has already
                            ' stored a non-empty instance name.
                            _ConsoleMailSlot = New MailSlots.MailSlotWriter(New MailSlots.SlotName(EnumAndConstant.ConsoleSlotReaderName), 0)
                            If _ConsoleMailSlot.SlotExists AndAlso _instanceName <> String.Empty Then
                                ' The fields are joined by the "↓" separator, encoded as UTF-8 and
                                ' sent as Base64 text. They are a fixed prefix, the instance name,
                                ' the package base name and the stored mailbox size.
                                Dim tb As Byte() = Encoding.UTF8.GetBytes("01↓" & _instanceName & "↓" & Path.GetFileNameWithoutExtension(_MigPackageFileLocation) & "↓" & CStr(selection.MigratedState.TotalMailboxSize))
                                _ConsoleMailSlot.WriteData(Convert.ToBase64String(tb), False)
                            End If
                        Catch ex As Exception
                            Try
                                ' Failures are appended to MigProcessExceptions.txt in the
                                ' application base folder. The inner exception, if any, follows on
                                ' an indented entry.
                                FileIO.FileSystem.WriteAllText($"{AppDomain.CurrentDomain.SetupInformation.ApplicationBase}MigProcessExceptions.txt", String.Format("{0:s} - {1}{2}{3}{2}{2}", Now, ex.Message, vbCrLf, ex.StackTrace), True)
                                If ex.InnerException IsNot Nothing Then

                                    FileIO.FileSystem.WriteAllText($"{AppDomain.CurrentDomain.SetupInformation.ApplicationBase}MigProcessExceptions.txt", String.Format("     - {0}{1}{2}{1}{1}", ex.InnerException.Message, vbCrLf, ex.InnerException.StackTrace), True)
                                End If
                            Catch
                            End Try

                        End Try

                        If ht.ContainsKey("messagecount") AndAlso ht.ContainsKey("foldersize") Then
                            ' Status.Status is changed in place, so the caller sees the text with
                            ' the totals appended. The per-folder counters restart for the new
                            ' folder.
                            Status.Status = Status.Status & " - Total size: " & ht("foldersize") & " Total Messages: " & ht("messagecount")
                            _FolderMessagesProcessed = 0
                            _FolderMessageCount = 0
                            _FolderMessageCount = CDbl(ht("messagecount"))
                        End If
                        If Status.Status.StartsWith("Current Folder is:", StringComparison.CurrentCultureIgnoreCase) Then
                            ' Only the first occurrence of the prefix is removed,
                            ' case-insensitively. "Current Folder is: Inbox - Total size: 10 Total
                            ' Messages: 3" therefore shows as " Inbox - Total size: 10 Total
                            ' Messages: 3", leading space included.
                            lblfolderName.Text = Replace(Status.Status, "Current Folder is:", "", 1, 1, CompareMethod.Text)
                            lblCurrentFolder.Text = CurFolder
                            lblCurrentFolder.Values.ExtraText = String.Empty
                        End If

                    Case 9918
                        ' The flag is set even when "bitspersecond" is missing, so the caller
                        ' treats any rate event as a rate status.
                        statusIsBitsPerSecond = True
                        If ht.ContainsKey("bitspersecond") Then
                            ' For 5,242,880 bits per second, megabitsPerSec is 5.0, kilobitsPerSec is 5120 and
                            ' BpsCalc is 5.0. The rate counters below are incremented by each
                            ' sample rather than set, so every reading adds up.
                            Dim megabitsPerSec As Double = Math.Round((ht("bitspersecond") / 1024) / 1024, 2)
                            ' Assigning the Double quotient to Int64 rounds to the nearest whole
                            ' number, halves to even. For example, 1,500 bits gives 1.46, which
                            ' becomes 1.
                            Dim kilobitsPerSec As Int64 = ht("bitspersecond") / 1024
                            BpsCalc = (ht("bitspersecond") / 1024) / 1024
                            If _PerfcountersInstalled Then
                                'update perfcounters

                                If _PerfCounters.ContainsKey(PerfCounterBitsPerSec) Then
                                    _PerfCounters(PerfCounterBitsPerSec).Incrementby(CLng(ht("bitspersecond")))

                                End If
                                If _PerfCounters.ContainsKey(PerfCounterBitsPerSec & "_Total") Then
                                    _PerfCounters(PerfCounterBitsPerSec & "_Total").Incrementby(CLng(ht("bitspersecond")))

                                End If
                                If _PerfCounters.ContainsKey(PerfCounterKBitsPerSec) Then
                                    _PerfCounters(PerfCounterKBitsPerSec).Incrementby(kilobitsPerSec)

                                End If
                                If _PerfCounters.ContainsKey(PerfCounterKBitsPerSec & "_Total") Then
                                    _PerfCounters(PerfCounterKBitsPerSec & "_Total").Incrementby(kilobitsPerSec)

                                End If
                                If _PerfCounters.ContainsKey(PerfCounterMbitsrSec) Then
                                    _PerfCounters(PerfCounterMbitsrSec).Incrementby(BpsCalc)

                                End If
                                If _PerfCounters.ContainsKey(PerfCounterMbitsrSec & "_Total") Then
                                    _PerfCounters(PerfCounterMbitsrSec & "_Total").Incrementby(BpsCalc)

                                End If
                            End If

                            ' The header shows the two-decimal rounded value, while the perf
                            ' counters get the unrounded BpsCalc.
                            headerMain.Values.Description =
                                String.Format("{0} MBits Per Second (est)", megabitsPerSec.ToString)
                            ' _MaxBPS keeps the highest rounded rate seen so far, and it never
                            ' decreases here.
                            If megabitsPerSec > _MaxBPS Then
                                _MaxBPS = megabitsPerSec
                            End If
                        End If
                End Select
            End If
            ' This clears only the local variable, and Status.Tag still refers to the same table.
            ht = Nothing
        End If
        ' This runs after every event, whatever the tag type, so a cancel requested by the limit
        ' check above is acted on in the same call.
        DoCancelOperationCheck()
    End Sub


End Class
