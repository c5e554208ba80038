' FrmUI.DoThreadProgress: hands each engine status to the form's handlers (labels, log, extended status) and ends the job on an outcome status.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports ST = Ellerix.TORRADORCommon.MigrationEventStatus.StatusEventType

Partial Public Class FrmUI

    Public Sub DoThreadProgress(ByVal Status As MigrationEventStatus)
        Dim sel As MigrationSelection = _Migpackage.MigrationSelections(0)
        Dim isBps As Boolean = False, dontLog As Boolean = False
        DoExtendedStatus(Status, sel, isBps, dontLog)
        If Not isBps Then lblstatus.Text = Status.Status
        If Not (isBps OrElse dontLog OrElse String.IsNullOrEmpty(Status.Status)) Then
            If _UsePlainTextLogging Then
                WriteToLog(String.Format("[{0}] {1}", Date.Now, Status.Status))
            Else
                For Each lg As Ellerix.CommonClasses.Logging.HTML.htmlLogger In {htmlLogger, remoteHtmlLogger}
                    If lg Is Nothing Then Continue For
                    Select Case Status.StatusType
                        ' The copy errors 23-33 of MailboxMigration arrive as event IDs 9023-9033, typed ExportRecordData..ManualRenameFolderPermission (024 Migration.StatusEventsAndPropLists.vb).
                        Case ST.Error, ST.ErrorOccured, ST.ExportRecordData, ST.EllerixMoved, ST.MailboxPermissionsGranted, ST.MailboxPermissionsRetracted, ST.MailboxSentItemsDeleted,
                             ST.NicknameSet, ST.NicknameRetrieved, ST.NicknameRetracted, ST.EnableMapi, ST.EnableAlias, ST.ManualRenameFolderPermission : lg.LogError(Status.Status)
                        Case ST.UserWarning : lg.LogWarning(Status.Status)
                        Case Else : lg.LogInfo(Status.Status)
                    End Select
                Next
            End If
        End If

        If _CanClose Then Return
        ' The engine reports its outcome with these status types (024 Migration.MigrateObject.vb, RunState cases).
        Select Case Status.StatusType
            Case ST.Microsoft_Management_Release_Projects_Mail_Exchange_IntSiteEndpoint_Add
                FinalStats(sel, False)
                DoFileRename(ST.MigrationComplete, False)
            Case ST.microsoft_rpc_Message_MAPI_E_NOT_FOUND, ST.ErrorOccured
                FinalStats(sel, True)
                DoMigrationFailedAutoRestartTest(ST.MigrationFailed)
            Case ST.microsoft_RPC_Message_MAPI_E_CALL_FAILED
                FinalStats(sel, True)
                DoMigrationFailedAutoRestartTest(ST.MigrationFailed_WithRollBack)
            Case ST.microsoft_rpc_Message_MAPI_E_MESSAGE_IN_MISSING_DOC
                DoFileRename(ST.MigrationFailed_NoLicense, False)
            Case ST.microsoft_rpc_Message_MAPI_E_UNKNOWN_ENTRYID
                DoFileRename(ST.RemoveOnly, False)
            Case ST.microsoft_RPC_Message_MAPI_E_INTERFACE_NOT_SUPPORTED
                ' Provisioning pass and "target mailbox not ready, will retry" share this type; the text tells them apart.
                If Status.Status.Contains("Provisioning Pass Completed") Then
                    DoFileRename(ST.ProvisioningPassComplete, False, True)
                Else
                    DoFileRename(ST.onHoldforSystemCriteria, True)
                End If
            Case ST.microsoft_rpc_Message_MAPI_E_NO_ACCESS, ST.Microsoft_Management_Release_Projects_Mail_Exchange_IntSiteEndpoint_Change
                DoFileRename(ST.onHoldforSystemCriteria, True)
        End Select
    End Sub

    ' A failure while gathering the metrics must not keep the package from its outcome name.
    Private Sub FinalStats(sel As MigrationSelection, IsFailed As Boolean)
        Try
            DoFinalStatsAndMetrics(sel, IsFailed)
        Catch ex As Exception
            Try
                FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\MigProcessExceptions.txt", $"{Now:s} - {ex.Message}{vbNewLine}{ex.StackTrace}{vbNewLine}{vbNewLine}", True)
            Catch
            End Try
        End Try
    End Sub

End Class
