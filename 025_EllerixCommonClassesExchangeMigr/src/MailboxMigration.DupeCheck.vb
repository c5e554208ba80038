' Decides, for each source message during a mailbox migration, whether it should be copied to the
' target. The decision combines the DataRecopyOption flag setting with a dupe table keyed by the
' source entry ID string, whose entries hold the target entry ID and a recorded modification time.
' Depending on the mode, an existing target copy is opened to confirm it exists or hard-deleted so
' it can be recopied; deleting also removes its table entry and lowers msgCopySuccessCounter. A
' second routine subscribes to source-store notifications and keeps the sink in
' newMessageTrackingSink.
Imports System.DirectoryServices
Imports System.IO
Imports Ellerix.TORRADORCommon.HelperClass
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports Mapi.NET
Imports System.Runtime.InteropServices
Imports Proxy = LDAP
Imports ActiveDs = System.DirectoryServices.ActiveDirectory
Imports ComTypes = System.Runtime.InteropServices.ComTypes
Imports Mapi.NET.IDsAndFlags
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports Microsoft.VisualBasic.FileIO
Imports Ellerix.TORRADORCommon
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports DataObjectStore
Imports ExceptionHelperEx = Ellerix.TORRADORCommon.ExceptionHelper
Imports Ellerix.AsynchStreams

Partial Public Class MailboxMigration
    Implements IDisposable

    ''' <summary>
    ''' Returns True when msg should be copied. The first three modes are exclusive through ElseIf,
    ''' in the priority OverwriteModified, SkipExisting, OverWriteExisting. The CopyNonExisting,
    ''' CopyNew and force-copy checks then run in turn, and each can overwrite the result, so the
    ''' last assignment wins.
    ''' </summary>
    Private Function DupeCheckAllowCopy(dupeTable As System.Collections.Generic.IDictionary(Of String, DupeTableItem), msg As Mapi.NET.Message, targetFolder As Mapi.NET.Folder) As Boolean
        ' The setting is read again on every call, so a change to it affects the next message
        ' checked.
        Dim oExistingItemFlag As ExistingItemFlag = ObtainAppSetting("DataRecopyOption", AppSettingType.Int, "Control", False, "")
        Dim blnReturnValue As Boolean = False
        ' A value of 0 means no flags are set, and every message is copied without consulting the
        ' dupe table.
        If oExistingItemFlag = 0 Then
            Return True
        End If
        ' A message missing from dupeTable leaves the result False here; only the later CopyNew or
        ' force-copy checks can turn it True.
        If (oExistingItemFlag And ExistingItemFlag.OverwriteModified) = ExistingItemFlag.OverwriteModified Then
            If dupeTable.ContainsKey(msg.EntryID.ToString) Then
                Try
                    ' Open the target item
                    Using oTargetItem As Mapi.NET.Message = targetStore.ItemFromID(DirectCast(dupeTable(msg.EntryID.ToString).TargetEntryID, Mapi.NET.EntryID), Flags.StoreOpenEntryFlags.BestAccess)
                        ' The source modification time is compared with the time recorded in the
                        ' dupe entry, not with the target item itself.
                        Dim sourceLastModified As System.DateTime = msg.LastModificationTime
                        ' Example: source modified 10:05:00 and recorded 10:02:00 gives 180
                        ' seconds, so the target is replaced; recorded 10:04:00 gives 60 seconds,
                        ' so it is kept.
                        Dim tsTimeSpanCalc As TimeSpan = sourceLastModified.Subtract(dupeTable(msg.EntryID.ToString).Modified)
                        ' The limit is strictly greater than 120 seconds, so a gap of exactly 120
                        ' or a negative gap (source older) keeps the target.
                        If tsTimeSpanCalc.TotalSeconds > 120 Then
                            Try
                                ' The target is hard-deleted from targetFolder by its stored entry
                                ' ID. The key is removed only after the delete succeeds, so the
                                ' table never loses an entry whose target still exists.
                                targetFolder.DeleteItem(DirectCast(dupeTable(msg.EntryID.ToString).TargetEntryID, Mapi.NET.EntryID), Flags.DeleteMsgFlags.DeleteHard, IntPtr.Zero)
                                dupeTable.Remove(msg.EntryID.ToString)
                                ' The copy that will follow counts again, so the earlier success
                                ' is taken back.
                                msgCopySuccessCounter -= 1
                                blnReturnValue = True
                            Catch ex As Exception

                                ' A failed delete leaves the table entry and the counter unchanged
                                ' and blocks the copy.
                                blnReturnValue = False
                            End Try
                        Else
                            blnReturnValue = False
                        End If
                    End Using
                Catch exMapi As Mapi.NET.MapiException When exMapi.Error = -2147221233
                    ' For this one error code when opening the target, this mode does not copy.
                    blnReturnValue = False
                Catch Ex As Exception
                    ' Appends a line to UnhandledExceptions.txt in the application folder, with a
                    ' sortable timestamp, the process name and the exception message.
                    File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0} - Current Method: MailboxMigration.DupeCheckAllowCopy{1}", String.Format("{0:s}:: {1}", Now, Process.GetCurrentProcess.ProcessName), String.Format("{0}{1}An error occurred when trying to check for the existence of a target message:  {2}{3}{4}{5}", vbCrLf, vbTab, Ex.Message, vbCrLf, vbCrLf, vbCrLf)))
                    blnReturnValue = False
                End Try
            End If
        ElseIf (oExistingItemFlag And ExistingItemFlag.SkipExisting) = ExistingItemFlag.SkipExisting Then
            ' The target is opened only if the message is in the table and
            ' ValidateTargetExistsBeforeSkip is also set. Otherwise the result stays False, so
            ' known items are skipped without a check.
            If dupeTable.ContainsKey(msg.EntryID.ToString) AndAlso (oExistingItemFlag And ExistingItemFlag.ValidateTargetExistsBeforeSkip) = ExistingItemFlag.ValidateTargetExistsBeforeSkip Then
                Try
                    ' Open the target item
                    Using oTargetItem As Mapi.NET.Message = targetStore.ItemFromID(DirectCast(dupeTable(msg.EntryID.ToString).TargetEntryID, Mapi.NET.EntryID), Flags.StoreOpenEntryFlags.BestAccess)

                    End Using
                    ' Opening succeeded, so the existing target copy stands and the message is
                    ' skipped.
                    blnReturnValue = False
                Catch exMapi As Mapi.NET.MapiException When exMapi.Error = -2147221233
                    ' On this error code the message is recopied and the counter lowered, but its
                    ' table entry is not removed.
                    blnReturnValue = True
                    msgCopySuccessCounter -= 1
                Catch Ex As Exception
                    File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0} - Current Method: MailboxMigration.DupeCheckAllowCopy{1}", String.Format("{0:s}:: {1}", Now, Process.GetCurrentProcess.ProcessName), String.Format("{0}{1}An error occurred when trying to check for the existence of a target message:  {2}{3}{4}{5}", vbCrLf, vbTab, Ex.Message, vbCrLf, vbCrLf, vbCrLf)))
                    blnReturnValue = False
                End Try
            End If
        ElseIf (oExistingItemFlag And ExistingItemFlag.OverWriteExisting) = ExistingItemFlag.OverWriteExisting Then
            ' Unlike OverwriteModified, the target is replaced whenever the message is in the
            ' table, whatever its modification time.
            If dupeTable.ContainsKey(msg.EntryID.ToString) Then
                Try
                    ' Open the target item
                    Using oTargetItem As Mapi.NET.Message = targetStore.ItemFromID(DirectCast(dupeTable(msg.EntryID.ToString).TargetEntryID, Mapi.NET.EntryID), Flags.StoreOpenEntryFlags.BestAccess)
                        Try
                            targetFolder.DeleteItem(DirectCast(dupeTable(msg.EntryID.ToString).TargetEntryID, Mapi.NET.EntryID), Flags.DeleteMsgFlags.DeleteHard, IntPtr.Zero)
                            dupeTable.Remove(msg.EntryID.ToString)
                            msgCopySuccessCounter -= 1
                            blnReturnValue = True
                        Catch ex As Exception
                            blnReturnValue = False
                        End Try
                    End Using
                Catch exMapi As Mapi.NET.MapiException When exMapi.Error = -2147221233
                    ' On this error code the result is False, unlike the SkipExisting branch,
                    ' which recopies.
                    blnReturnValue = False
                Catch Ex As Exception
                    File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0} - Current Method: MailboxMigration.DupeCheckAllowCopy{1}", String.Format("{0:s}:: {1}", Now, Process.GetCurrentProcess.ProcessName), String.Format("{0}{1}An error occurred when trying to check for the existence of a target message:  {2}{3}{4}{5}", vbCrLf, vbTab, Ex.Message, vbCrLf, vbCrLf, vbCrLf)))
                    blnReturnValue = False
                End Try
            End If
        End If
        ' This check runs after, and independently of, the mode chosen above, so it can override
        ' that result.
        If (oExistingItemFlag And ExistingItemFlag.CopyNonExisting) = ExistingItemFlag.CopyNonExisting Then
            If dupeTable.ContainsKey(msg.EntryID.ToString) Then
                Try
                    ' Open the target item
                    Using oTargetItem As Mapi.NET.Message = targetStore.ItemFromID(DirectCast(dupeTable(msg.EntryID.ToString).TargetEntryID, Mapi.NET.EntryID), Flags.StoreOpenEntryFlags.BestAccess)

                    End Using
                    ' The target opened, so an existing copy blocks the copy.
                    blnReturnValue = False
                Catch exMapi As Mapi.NET.MapiException When exMapi.Error = -2147221233
                    ' This error code allows the copy and lowers the counter.
                    blnReturnValue = True
                    msgCopySuccessCounter -= 1
                Catch ex As Exception
                    File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0} - Current Method: MailboxMigration.DupeCheckAllowCopy{1}", String.Format("{0:s}:: {1}", Now, Process.GetCurrentProcess.ProcessName), String.Format("{0}{1}An error occurred when trying to check for the existence of a target message:  {2}{3}{4}{5}", vbCrLf, vbTab, ex.Message, vbCrLf, vbCrLf, vbCrLf)))
                    ' Here any other exception also allows the copy, unlike the other branches,
                    ' which block it.
                    blnReturnValue = True
                End Try
            End If
        End If
        ' CopyNew only ever sets True, for messages absent from the table, and never clears an
        ' earlier True.
        If (oExistingItemFlag And ExistingItemFlag.CopyNew) = ExistingItemFlag.CopyNew Then
            If Not dupeTable.ContainsKey(msg.EntryID.ToString) Then
                blnReturnValue = True
            End If
        End If

        ' Force-copy runs last, so for the listed message classes it decides the final result.
        If ObtainAppSetting("ForceCopySpecificItemTypes", AppSettingType.Bool, "Control", False, "") Then
            Dim msgClassArray() As String = ObtainAppSetting("ForceCopyTypes", AppSettingType.StringArray, "Control", False, "")

            ' A missing or empty type list turns force-copy off even when the Bool setting is on.
            If msgClassArray IsNot Nothing AndAlso msgClassArray.Length <> 0 Then
                Dim strItemClass As String = msg.MessageClass
                ' Both sides start and end with "|" and the search ignores case. Example:
                ' {"IPM.Note","IPM.Contact"} becomes "|IPM.Note|IPM.Contact|", and class
                ' "ipm.contact" is found as "|ipm.contact|".
                If (String.Format("|{0}|", String.Join("|", msgClassArray)).IndexOf(String.Format("|{0}|", strItemClass), StringComparison.OrdinalIgnoreCase) >= 0) Then
                    ' A forced item already in the table has its target deleted first. An item not
                    ' in the table is simply allowed (the Else branch).
                    If dupeTable.ContainsKey(msg.EntryID.ToString) Then
                        Try
                            ' Open the target item
                            Using oTargetItem As Mapi.NET.Message = targetStore.ItemFromID(DirectCast(dupeTable(msg.EntryID.ToString).TargetEntryID, Mapi.NET.EntryID), Flags.StoreOpenEntryFlags.BestAccess)
                                Try
                                    targetFolder.DeleteItem(DirectCast(dupeTable(msg.EntryID.ToString).TargetEntryID, Mapi.NET.EntryID), Flags.DeleteMsgFlags.DeleteHard, IntPtr.Zero)
                                    dupeTable.Remove(msg.EntryID.ToString)
                                    msgCopySuccessCounter -= 1
                                    blnReturnValue = True
                                Catch ex As Exception
                                    blnReturnValue = False
                                End Try
                            End Using
                        Catch exMapi As Mapi.NET.MapiException When exMapi.Error = -2147221233
                            ' On this error code the copy goes ahead and the counter is lowered,
                            ' but the table entry stays.
                            blnReturnValue = True
                            msgCopySuccessCounter -= 1
                        Catch ex As Exception
                            ' After logging, the forced copy is blocked.
                            File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0} - Current Method: MailboxMigration.DupeCheckAllowCopy{1}", String.Format("{0:s}:: {1}", Now, Process.GetCurrentProcess.ProcessName), String.Format("{0}{1}An error occurred when trying to check for the existence of a target message:  {2}{3}{4}{5}", vbCrLf, vbTab, ex.Message, vbCrLf, vbCrLf, vbCrLf)))
                            blnReturnValue = False
                        End Try
                    Else
                        blnReturnValue = True
                    End If

                End If
            End If
        End If

        ' False if no branch set True, for example SkipExisting with the message already in the
        ' table.
        Return blnReturnValue
    End Function

    ''' <summary>
    ''' When MigrateNow converts to True, source-store notifications are started. Any exception is
    ''' caught and discarded, which leaves newMessageTrackingSink as it was.
    ''' </summary>
    Private Sub EnableNewMessageTracking(MigrateNow As OperationResult, Optional ThreadedEvents As Boolean = False)
        Try
            If MigrateNow Then
                ' The flags are combined with Or so a single subscription covers new mail, created
                ' objects and moved objects.
                newMessageTrackingSink = sourceStore.BeginNotification(True, Flags.AdviseFlags.NewMail Or Flags.AdviseFlags.ObjectCreated Or Flags.AdviseFlags.ObjectMoved, Nothing) 'Trap New Message
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
