' Grants the source account Full Access on the target coexistence object, retrying through a
' label-and-GoTo loop that waits before every attempt. The retry limit, the wait length and
' whether running out of attempts counts as failure are read from app settings once per call. The
' source Exchange version picks the route: a security-descriptor write for Exchange 2003, or a
' helper call for any other version that clears the country attribute first and restores it
' afterwards. The outcome comes back as a RunState plus the ByRef shouldReturn flag, which is set
' True only on the failure returns.
Imports Ellerix.TORRADORCommon

Partial Public Class Migration
    Implements IDisposable

#Region "Full Mailbox Access Permission"
    ''' <summary>
    ''' Selection supplies both sides of the grant: the source recipient's directory object, which
    ''' yields the trustee, and the target recipient's coexistence object, which receives the right.
    ''' </summary>
    Private Function DoSetFullMailboxAccessPermission(ByVal Selection As TORRADORCommon.DomainObjects.MigrationSelection, ByRef shouldReturn As Boolean, Optional ByVal InitialWaitEnabled As Boolean = True) As RunState
        shouldReturn = False
        Dim _total_attempts As Integer = 0
        ' These values are read once per call, so every retry uses the same limit and wait; a wait
        ' of 0 makes the retries run back to back.
        Dim _totalPermissionAttempts As Integer = ObtainAppSetting("TotalPermissionAttempts", HelperClass.AppSettingType.Number, "Control", False, "")
        Dim _WaitTimeInSecondsForEachPermissionAttempt As Integer = ObtainAppSetting("WaitTimeInSecondsForEachPermissionAttempt", HelperClass.AppSettingType.Number, "Control", False, "")
        Dim _IgnorePermissionFailure As Boolean = ObtainAppSetting("IgnorePermissionFailure", HelperClass.AppSettingType.Boolean, "Control", False, "")
        Try
RetrySetPermission:
            StatusEvent(Selection, "Waiting " & _WaitTimeInSecondsForEachPermissionAttempt.ToString & " seconds for DC/GC replication after creating source backup user object.", True, 200, Nothing)
            ' The sleep comes before every pass, including the first. With a 30 second wait, a
            ' limit of 3 and every attempt failing, four passes run and at least 120 seconds are
            ' spent sleeping.
            System.Threading.Thread.Sleep(_WaitTimeInSecondsForEachPermissionAttempt * 1000)
            ' The counter rises after this check, so a limit of 3 allows three grant attempts and
            ' then stops on the fourth pass. A limit of 0 stops before any attempt is made.
            ' Either way, at least one wait still happens.
            If _total_attempts >= _totalPermissionAttempts Then
                ' When this point is reached the count shown equals the configured limit.
                ErrorEvent(Selection, "Attempted to set Full Access permissions " & _total_attempts.ToString & " times and the process has been unsuccessful. This is often a delay in AD DC/GC replication. Please review the logs for further details.", Nothing, False)

                ' With IgnorePermissionFailure on, running out of attempts returns OK with
                ' shouldReturn False, so the caller carries on without the permission.
                If _IgnorePermissionFailure = False Then
                    shouldReturn = True
                    Return RunState.Failed
                Else
                    shouldReturn = False
                    Return RunState.OK
                End If

            End If
            _total_attempts += 1
            Dim errMessage As String = ""
            ' The trustee is resolved again on every pass and is not cached between retries.
            Dim sourceTrustee As String = _Ex2003Helper.GetTrusteFromDirectoryEntry(Selection.SourceRecipient.CurrentDirectoryObject, False)
            If sourceTrustee = String.Empty Then
                ' This throw goes to the outer Catch, which ends the method with Failed and makes
                ' no further retries.
                Throw New Exception("Error, could not resolve source windows account to a trustee value")

            End If
            StatusEvent(Selection, "Attempting to Grant source user " & sourceTrustee & " Full Access permissions to the backup user object.", True, 3522, Nothing)

            If _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2003 Then


                ' On success the empty branch falls through to the final Return OK.
                If _Ex2003Helper.SetMsExchangeSecurityDescriptor_FullMailboxRights(Selection.TargetRecipient.CurrentCoexistanceObject,
                                                                                  sourceTrustee, False, errMessage) Then

                Else
                    ' On failure, the text left in errMessage is reported and the whole
                    ' wait-and-attempt cycle repeats.
                    ErrorEvent(Selection, "Error setting full mailbox rights on backup user object. The error was " & errMessage, Nothing, True)
                    GoTo RetrySetPermission

                End If


            ElseIf _MigrationPackage.MigrationType.SourceExchangeVersion = TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010 Then
                ' savedCountry stays Nothing when the attribute is empty or cannot be read, and
                ' then nothing is restored later.
                Dim savedCountry As Object = Nothing
                'Copy the country (c) prop value so we can restore it to the backup source user at the end of this process
                'This prevents the migrated object from being hidden from the GAL by this process.
                Try
                    ' The value is read, kept, cleared and committed before the grant. A failure
                    ' here is only recorded in _Exceptions, and the grant still goes ahead.
                    If EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "c", vbCr) <> "" Then savedCountry = GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "c", vbCr) : Selection.TargetRecipient.CurrentCoexistanceObject.Properties("c").Clear() : Selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()
                Catch ex As Exception
                    _Exceptions.Add(ex)

                End Try
                ' The grant targets the coexistence object by its distinguished name and runs
                ' against the source environment's domain controller.
                If _Exchange10SourceHelper.SetMailboxRight_FullAccess(GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "distinguishedname", vbCr), sourceTrustee, MigrationPackage.SourceEnvironment.DomainController.DomainControllerFQDN) = False Then
                    Try
                        ' The value is restored before the retry, so the next pass reads it and
                        ' clears it again.
                        If savedCountry IsNot Nothing Then SetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "c", savedCountry, True)

                    Catch ex As Exception
                        _Exceptions.Add(ex)

                    End Try
                    ' Like the matching check in the other branch, the warning is raised only on
                    ' the last allowed attempt.
                    If _total_attempts >= _totalPermissionAttempts Then
                        WarningEvent(Selection, "Error setting full mailbox rights on backup user object. The error was " & errMessage, 354354)
                    End If

                    GoTo RetrySetPermission
                Else
                    Try
                        If savedCountry IsNot Nothing Then SetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "c", savedCountry, True)

                    Catch ex As Exception
                        _Exceptions.Add(ex)

                    End Try
                End If


            Else

                ' This branch covers every source version other than 2003 and 2010. It repeats the
                ' 2010 steps and also writes each failure to a file.
                Dim savedCountry As Object = Nothing
                'Copy the country (c) prop value so we can restore it to the backup source user at the end of this process
                'This prevents the migrated object from being hidden from the GAL by this process.
                Try
                    If EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "c", vbCr) <> "" Then savedCountry = GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "c", vbCr) : Selection.TargetRecipient.CurrentCoexistanceObject.Properties("c").Clear() : Selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()
                Catch ex As Exception
                    _Exceptions.Add(ex)

                End Try
                If _Exchange10SourceHelper.SetMailboxRight_FullAccess(GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "distinguishedname", vbCr), sourceTrustee, MigrationPackage.SourceEnvironment.DomainController.DomainControllerFQDN) = False Then
                    Try
                        If savedCountry IsNot Nothing Then SetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "c", savedCountry, True)

                    Catch ex As Exception
                        _Exceptions.Add(ex)

                    End Try

                    ' This fires only after the last allowed attempt, so the warning
                    ' appears once, just before the final stop.
                    If _total_attempts >= _totalPermissionAttempts Then
                        WarningEvent(Selection, "Error setting full mailbox rights on backup user object. The error was " & errMessage, 1354)
                    End If

                    ' Each failed attempt appends an entry to UnhandledExceptions.txt in the
                    ' application directory, holding a sortable timestamp, the process name and
                    ' the method name.
                    System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & System.Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: Migration.DoSetFullMailboxAccessPermission" & vbCrLf & vbTab & errMessage & vbCrLf & vbCrLf & vbCrLf)

                    GoTo RetrySetPermission
                Else
                    Try
                        If savedCountry IsNot Nothing Then SetProp(Selection.TargetRecipient.CurrentCoexistanceObject, "c", savedCountry, True)

                    Catch ex As Exception
                        _Exceptions.Add(ex)

                    End Try

                End If

            End If

        Catch ex As Exception

            ' Any exception raised inside the loop, including one from the file append, stops
            ' further retries.
            ErrorEvent(Selection, "Error setting full mailbox rights on backup user object. The error was " & ex.Message, ex, True)

            shouldReturn = True
            Return RunState.Failed

        End Try
        ' Reached only after a grant that succeeded.
        Return RunState.OK
    End Function
#End Region


End Class
