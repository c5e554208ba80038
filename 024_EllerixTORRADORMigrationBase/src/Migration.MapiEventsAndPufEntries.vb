' Checks mailbox stores and passes on migration events for one mailbox migration. CheckMailStore
' decides whether a store may be used by looking at its online state, DNS resolution and
' free-space performance counters. The MAPI handlers turn copy-engine callbacks into status or
' error events, and for localized sources they rename the target's default folders through
' PowerShell. WriteProfileControlEntry builds a pipe-delimited profile update line, removes older
' matching lines with RemoveDupePUFEntrys, then appends the new one. ErrorEvent is the shared
' failure path: it records the last error, writes the application log and raises Migration_Error.
Imports Ellerix.TORRADORCommon.Exchange10Helper
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.CommonClasses.Exchange.Migration
Imports Ellerix.MSOL
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions
Partial Public Class Migration
	Implements IDisposable

	#Region "Migration variables"
    ''' <summary>
    ''' Raised only from ErrorEvent when RaiseEvt is True, with a MigrationEventStatus whose
    ''' HasError is set and whose StatusType is Error.
    ''' </summary>
    Public Event Migration_Error As Migration_ErrorEventHandler

#End Region


	#Region "Helper and Utility Functions"

	''' <summary>
	'''	Checks the hard drive free space which contains an Exchange mailboxstore.
    ''' </summary>
	Private Function CheckMailStore(ByVal MailboxStore As ExStoreDB, ByRef CheckResultMessage As String, Optional ByVal MailboxStoreIsSource As Boolean = False) As Boolean
        ' Thresholds are re-read from settings before each check, so a changed minimum applies on
        ' the next call without a restart.
        Dim MinimumDriveSpacePercent As Integer
        Dim MinimumDriveSpaceMeg As Integer
        Dim CheckStatus As Boolean = True
		Dim whoami As String

		' A missing store is reported in CheckResultMessage but still passes, so callers cannot
		' treat a True result alone as proof that a store was checked.
		If MailboxStore Is Nothing Then
			CheckResultMessage = STR_NoValidMailboxStoreAvailableToCheckAtThisTime
            Return True
        End If

		' An offline store or one under restore always fails, whether it is the source or the
		' target.
		If MailboxStore.DatabaseOffLine OrElse MailboxStore.msExchDatabaseBeingRestored Then
			CheckResultMessage = STR_TheMailboxstore & MailboxStore.Name & STR_IsOfflineOrARestoreIsCurrentlyActiveAtThisTime
			Return False
        End If

		'	Check to see if we can resolve the host name of the database server.  If not warn the user.
		If Not MailboxStore.HostHasBeenResolved Then
			' DNS failure only raises warning 977 and the checks go on; the flag is set only after
			' a successful lookup, so an unresolved host is looked up again on every call.
			Try
                System.Net.Dns.GetHostEntry(MailboxStore.GetDBHostServerName)
                MailboxStore.HostHasBeenResolved = True
            Catch ex As Exception
				WarningEvent("The Exchange server " & MailboxStore.GetDBHostServerName & " could not be resolved by DNS. Please make sure that DNS is working properly." & EvtLogSpace & ex.ToString, 977)
			End Try
		End If

		whoami = ""
		Try
			whoami = Environment.UserDomainName & "\" & Environment.UserName & " "
		Catch ex As Exception
			'take no action.  we are trying to append the current user to an error message and nothing more
		End Try

		'	Check to see if it is possible to interogate drive resources.
		If MailboxStore.DBDiskFreeSpacePerfPCTInstalled Then
            ' Percentage check on the database drive: a target below the minimum returns False at
            ' once, which skips the megabyte and log-drive checks.
            MinimumDriveSpacePercent = GetExchangeServerFreeSpacePercentage()
			Try
                ' The value put in the message is a second NextValue sample, so it can differ
                ' slightly from the one that failed the comparison.
                If MailboxStore.DBDiskFreeSpacePCTCounter.NextValue() < MinimumDriveSpacePercent Then
					CheckResultMessage = STR_TheCurrentAvailableFreeDiskSpaceIs & MailboxStore.DBDiskFreeSpacePCTCounter.NextValue() & STR_ForTheMailboxStore & MailboxStore.Name & _
                        ", and this is less than the required free space percentage of " & MinimumDriveSpacePercent & "%. Please free up some disk space and try again or set a minimum value in the registry at the following location HKEY_CURRENT_USER\Software\Ellerix\Ellerix Mailbox Migration Manager 5.0\Control\MinExDataBaseDiskFreeSpacePercentage"
                    ' A low source store only warns and returns True, because copying out of it
                    ' does not need more room there; the later checks are still skipped.
                    If MailboxStoreIsSource Then
                        WarningEvent("Inspection of source mailbox store reveals that free disk space (as a percentage) on the source server, " + MailboxStore.Name + ", is less than " + MinimumDriveSpacePercent.ToString + _
                                     "%.  If the source store runs out of space or drops below exchange's minimum while migrating the migration could be interrupted.", 200)
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception
				' Any counter failure, such as missing rights on the Exchange server, is
				' downgraded to warning 5858 and the store passes without the remaining checks.
				WarningEvent("The exchange server failed to deliver one or more performance counter values when requested.  Please make sure the current user " + whoami + "has 'Local Administrator' permissions on the exchange server if you want the migrator to collect drive space information.", 5858)
                Return True
            End Try
        End If

		If MailboxStore.DBDiskFreeSpaceMegsInstalled Then
			' Absolute check in megabytes, reached only when the percentage check is not installed
			' or passed. Example: with a 500 MB minimum and a counter reading of 420, a target
			' store returns False.
			MinimumDriveSpaceMeg = GetExchangeServerFreeSpaceMegabytes()
			Try
                If MailboxStore.DBDiskFreeSpaceMegsCounter.NextValue() < MinimumDriveSpaceMeg Then
					CheckResultMessage = STR_TheCurrentAvailableFreeDiskSpaceIs1 & MailboxStore.DBDiskFreeSpaceMegsCounter.NextValue() & STR_MbForTheMailboxStore & MailboxStore.Name & _
                        ", and this is less than the required free space of " & MinimumDriveSpaceMeg & "Mb. Please free up some disk space and try again or set a minimum value in the registry at the following location HKEY_CURRENT_USER\Software\Ellerix\Ellerix Mailbox Migration Manager 5.0\Control\MinExDataBaseDiskFreeSpaceMegaBytes"
                    If MailboxStoreIsSource Then
                        WarningEvent("Inspection of source mailbox store reveals that free disk space (in megabytes) on the source server, " + MailboxStore.Name + ", is less than " + MinimumDriveSpaceMeg.ToString + _
                                  "MB.  If the source store runs out of space or drops below exchange's minimum while migrating the migration could be interrupted.", 200)
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception
				WarningEvent("The exchange server failed to deliver one or more performance counter values when requested.." + "  Please make sure the current user " + whoami + "has 'Local Administrator' permissions on the exchange server if you want the migrator to collect drive space information.", 5858)
                Return True
            End Try
        End If

		' With no parent storage group there is no log drive to check, so the result stays True.
		If MailboxStore.ParentStorageGroup Is Nothing Then
			CheckStatus = True
		ElseIf MailboxStore.ParentStorageGroup.LogFreeDiskSpacePCInstalled Then
			' Check the log drive the storage group is on...
			MinimumDriveSpacePercent = GetExchangeServerFreeSpacePercentage()
			Try
				' Unlike the database checks, a low target log drive sets CheckStatus to False
				' instead of returning, and a counter failure here just falls through with
				' CheckStatus unchanged.
				If MailboxStore.ParentStorageGroup.LogFreeDiskSpacePC.NextValue() < MinimumDriveSpacePercent Then
					CheckResultMessage = STR_TheCurrentAvailableLogDiskFreeDiskSpaceIs & MailboxStore.ParentStorageGroup.LogFreeDiskSpacePC.NextValue() & STR_ForTheMailboxStore & MailboxStore.Name & _
                        ", and this is less than the required free space percentage of " & MinimumDriveSpacePercent & "%. Please free up some disk space and try again or set a minimum value in the registry at the following location HKEY_CURRENT_USER\Software\Ellerix\Ellerix Mailbox Migration Manager 5.0\Control\MinExDataBaseDiskFreeSpacePercentage"
                    If MailboxStoreIsSource Then
                        WarningEvent("Inspection of source mailbox store reveals that free disk space(as a percentage) for exchange logs on the source server, " + MailboxStore.Name + ", is less than " + MinimumDriveSpacePercent.ToString + _
                                     "%.  If the source store runs out of space or drops below exchange's minimum while migrating the migration could be interrupted.", 200)
                        Return True
                    Else
                        CheckStatus = False
                    End If
                End If
            Catch ex As Exception
				WarningEvent("The exchange server failed to deliver one or more performance counter values when requested..." + "  Please make sure the current user " + whoami + "has 'Local Administrator' permissions on the exchange server if you want the migrator to collect drive space information.", 5858)
            End Try
        End If

		Return CheckStatus
	End Function

#End Region

	#Region "MAPI Class Event Handlers"

	''' <summary>
	'''	When the MAPI class signals that an operation failed.
	''' </summary>
	Private Sub _MapiClass_OperationException(ByVal Result As Ellerix.CommonClasses.Exchange.Migration.OperationResult, ByRef CancelOperation As Boolean) Handles _MapiClass.OperationException
        ' Indicate that an error event was raised and write it to the event log
        CancelOperation = True
        ' The operation is always cancelled, and the failure is logged and raised as
        ' Migration_Error against the current selection.
        ErrorEvent(_CurrentSelection, Result.ResultMessage, Result.OperationException, True)

    End Sub

	''' <summary>
	''' Each MAPI event is forwarded as a status event whose id is a base plus the event type's
	''' numeric value: 900 for internal information, 9000 for copy and data errors, 9900 otherwise.
	''' </summary>
	Private Sub _MapiClass_StatusEvent(ByVal EventType As MailboxMigration.EventTypes, ByVal EventMessage As String, ByVal EventData As System.Collections.Hashtable, ByRef CancelFurtherOperations As Boolean) Handles _MapiClass.StatusEvent
		Select Case EventType
            Case MailboxMigration.EventTypes.InternalInformationEvent
				StatusEvent(_CurrentSelection, EventMessage, True, 900 + EventType, EventData)
            Case MailboxMigration.EventTypes.CalendarItemInvalidDataError
				StatusEvent(_CurrentSelection, EventMessage, True, 9000 + EventType, EventData)

            Case MailboxMigration.EventTypes.ItemCopyError
				StatusEvent(_CurrentSelection, EventMessage, True, 9000 + EventType, EventData)

            Case MailboxMigration.EventTypes.NoItemCopyError
				StatusEvent(_CurrentSelection, EventMessage, True, 9000 + EventType, Nothing)

            ' Event types 24 to 33 are matched by number and reported like item copy errors, with
            ' no event data.
            Case 24, 25, 26, 27, 28, 29, 30, 31, 32, 33
				StatusEvent(_CurrentSelection, EventMessage, True, 9000 + EventType, Nothing)

            Case MailboxMigration.EventTypes.FolderCopyCompletionInformationEvent
				' Completion stamps MapiStop on the first selection in the package, not on
				' _CurrentSelection, so a package with several selections records it on item 0
				' only.
				_MigrationPackage.MigrationSelections(0).MigratedState.MapiStop = Date.Now

                StatusEvent(_CurrentSelection, EventMessage, True, 9900 + EventType, EventData)
            Case Else
				' Whatever the event type, CancelMigration is copied back afterwards, so a user
				' halt stops the copy engine at the next event.
				StatusEvent(_CurrentSelection, EventMessage, True, 9900 + EventType, EventData)
		End Select
		'cancel the migration if the user has requested a halt.
		CancelFurtherOperations = CancelMigration

    End Sub


	''' <summary>
	'''	When the MAPI class creates the source mailbox folder hash, this event is fired.  Compare the mailbox standard
	'''	folders to the standard folder names selected by the user. Given the folder names of a localized Exchange
	'''	installation there is no necessity that the standard folder names displayed to the end user in their client are
	'''	in english.
	''' </summary>
	Private Sub _MapiClass_CreatedSourceMailboxFolderHash(ByVal folderPattern As String, ByVal sourceMailboxDN As String, ByRef cancel As Boolean) Handles _MapiClass.CreatedSourceMailboxFolderHash
		' Only Exchange 2010 and above can set Regional Configuration with PowerShell
		If _Exchange10Helper Is Nothing OrElse Not Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$|365$") Then
			' Returns quietly, without cancelling, when no Exchange 2010 helper exists or the
			' target version name does not end in 2010, 2013, 2016, 2019 or 365, so older targets
			' keep their folder names.
			Exit Sub
		End If

		Dim selection As DomainObjects.MigrationSelection = _CurrentSelection

		' The folder pattern built by the MAPI class is the key into the culture table; an empty
		' or unknown pattern goes to the else branch, which cancels the copy.
		If Not String.IsNullOrEmpty(folderPattern) AndAlso GetCultureTable.ContainsKey(folderPattern) Then
			Dim folderLanguage As String = GetCultureTable()(folderPattern)

			' Check if the culture has following characters ", 0" then remove the ", 0"
			If folderLanguage.Contains(",") Then
				' Keeps the characters from index 1 up to, but not including, the first comma at
				' or after index 1, so both the first character and the comma suffix are dropped.
				folderLanguage = folderLanguage.Substring(1, folderLanguage.IndexOf(",", 1) - 1)
			End If


			StatusEvent(selection, "A matching language was found for the source mailbox's standard folder names: " & folderLanguage, True, 200, Nothing)
			StatusEvent(selection, "Note that this language value is only being used to rename the standard folder names.  Many language/cutlure values use the same folder names.  Do not be concerned if the culture being applied is not an exact match with the culture of the mailbox.", True, 200, Nothing)

			' The first short time ("t") and short date ("d") patterns of that culture become the
			' mailbox's time and date formats, so the target mailbox takes on the culture's
			' defaults as well as its folder names.
			Dim shortTime As String = CultureInfo.GetCultureInfo(folderLanguage).DateTimeFormat.GetAllDateTimePatterns("t"c)(0)
			Dim shortDate As String = CultureInfo.GetCultureInfo(folderLanguage).DateTimeFormat.GetAllDateTimePatterns("d"c)(0)
			' update the target mailbox folder names to reflect the culture found in the source store
			' set-MailboxRegionalConfiguration <mailbox> -LocalizeDefaultFolderName:$true -Language:"es-HN" -DateFormat:"yyyy-MM-dd" -TimeFormat:"HH:mm"

			'  since we are temporarily changing the msExchUserCulture property, save it for restoration later.
			Dim currentMSEXUserCulture As String = Common.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "msExchUserCulture", vbCr)

			' The logged command shows the parameters as a PowerShell line; the call itself goes
			' through the proxy or the helper below.
			StatusEvent(selection, "Attempting to use powershell to set the target mailbox's folder names: " & " set-MailboxRegionalConfiguration " & selection.TargetRecipient.TargetLegacyExchangeDN & " -LocalizeDefaultFolderName:$true -Language:'" & folderLanguage & "' -DateFormat:'" & shortDate & "' -TimeFormat:'" & shortTime & "'", True, 200, Nothing)

			Dim pserror As String = String.Empty
			' Office 365 targets go through the 365 proxy with the package's stored credentials,
			' and all other targets use the local Exchange 2010 helper. Both record an exception
			' as text, not throw it.
			If MigrationPackage.IsOffice365BasedTarget Then
				Try
					Ellerix365Proxy.SetMailboxRegionalConfiguration(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, selection.TargetRecipient.TargetLegacyExchangeDN, True, folderLanguage, shortDate, shortTime)
				Catch ex As Exception
					pserror = ex.ToString
				End Try
			Else
				Try
					_Exchange10Helper.SetMailboxRegionalConfiguration(selection.TargetRecipient.TargetLegacyExchangeDN, True, folderLanguage, shortDate, shortTime)
				Catch ex As Exception
					pserror = ex.ToString
				End Try
			End If
			' On failure only a warning is raised and the method returns before the restore step,
			' so the copy is not cancelled and msExchUserCulture is not written back.
			If Not String.IsNullOrEmpty(pserror) Then
				WarningEvent("Powershell call failed:  " & pserror, 200)
				Exit Sub
			End If
			StatusEvent(selection, "Target folders have been renamed to match source folders.", True, 200, Nothing)
			' restore the target mailbox user culture
			Try
				' The saved msExchUserCulture is written back only if it was non-empty, because
				' the regional configuration call may have changed it.
				If Not String.IsNullOrEmpty(currentMSEXUserCulture) Then
					Common.SetProp(selection.TargetRecipient.CurrentDirectoryObject, "msExchUserCulture", currentMSEXUserCulture, True)
				End If
			Catch
				WarningEvent(selection, "Set-MailboxRegionalConfiguration succeeded, but the attempt to reset the msExchUserCulture value failed.", -1)
			End Try
		Else
			ErrorEvent(selection, "Unable to determine source mailbox's standard folder language.", Nothing, True)
			ErrorEvent(selection, "Please refer to this document with instruction on how to help the application map the source folders to a language setting:  http://download.example/docs/FolderLanguageOverride.pdf.", Nothing, True)
			' Setting cancel asks the MAPI class to stop this mailbox, because default folders
			' could not be matched to a language.
			cancel = True
		End If
	End Sub

#End Region

	''' <summary>
	''' Writes the migrated user to the profile update control file. This is a text file with user
	''' information that is needed for updating Outlook profiles
	''' when the user logs on after the mailboxe has been moved.
	''' </summary>
	Private Function WriteProfileControlEntry(ByVal PUF_FileName As String, ByVal DisplayName As String, SourceLDN As String, ByVal SourceSvrHostName As String, _
                                              ByVal targetSvrHostname As String, ByVal targetLDN As String, ByVal targetsvrLDN As String, _
                                              ByVal SourcePrimarySmtp As String, ByVal targetSvrHostnameFQDN As String, ByVal Selection As Ellerix.TORRADORCommon.DomainObjects.MigrationSelection) As String
        Dim writer As StreamWriter 'used to write profile update control information to server file.
        Dim PUFLine As String ' line in profile update control file.
        PUFLine = ""
        ' An empty setting, or any target other than Exchange 2010 or 2013, gives the plain
        ' eight-field line with the real server names.
        Dim casArrayName As String = CStr(HelperClass.ObtainAppSetting("ClientAccessArrayName", HelperClass.AppSettingType.WorkingRegistry, "Control", False, ""))
        If _MigrationPackage.MigrationType.TargetExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange2010 AndAlso _MigrationPackage.MigrationType.TargetExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange2013 Then
            casArrayName = String.Empty
        End If

        If String.IsNullOrEmpty(casArrayName) Then
            ' Fields in order: source legacy DN, source host, target legacy DN, target host FQDN,
            ' target server legacy DN, display name, source primary SMTP, target host. The
            ' forwarding and target SMTP fields may be added after these.
            PUFLine = SourceLDN & "|" & SourceSvrHostName & "|" & targetLDN & "|" & targetSvrHostnameFQDN & "|" & targetsvrLDN & "|" & DisplayName & "|" & SourcePrimarySmtp & "|" & targetSvrHostname
        Else
            Dim targetsvrLDNCAS As String

            StatusEvent(Selection, "Registry key ClientAccessArrayName is in use. Mailbox CAS servers will be replaced with the following CAS Array value (" & casArrayName & ") within the PUF (Profile Update File).", True, 2395, Nothing)

            targetsvrLDNCAS = targetsvrLDN
            ' Only the last "/" segment of the server DN is replaced. Example:
            ' ".../cn=Servers/cn=MBX1" with array "CASARR" becomes ".../cn=Servers/cn=CASARR", and
            ' both host fields also become "CASARR".
            Dim serverDnParts As New List(Of String)(targetsvrLDNCAS.Split(CChar("/")))
            serverDnParts(serverDnParts.Count - 1) = "cn=" & casArrayName

            targetsvrLDNCAS = String.Join("/", serverDnParts.ToArray()).Trim
            PUFLine = SourceLDN & "|" & SourceSvrHostName & "|" & targetLDN & "|" & casArrayName & "|" & targetsvrLDNCAS & "|" & DisplayName & _
                  "|" & SourcePrimarySmtp & "|" & casArrayName
        End If

        Dim fwAddr As String = String.Empty
        ' Forwarding address source: the Office 365 mailbox's primary SMTP, falling back to the
        ' source targetAddress; for intra-org moves the source's own mail; otherwise the target's
        ' mail attribute.
        If Selection.TargetRecipient.IsOffice365Based Then
            fwAddr = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox).PrimarySmtpAddress
            If String.IsNullOrEmpty(fwAddr) Then
                WarningEvent("Unable to retrieve a Primary SMTP address from the Office 365 mailbox.  Reverting to source's forwarding address.", 200)
                fwAddr = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "targetAddress", vbCr)
            End If
        ElseIf MigrationPackage.MigrationType.IntraOrgMigration Then
            fwAddr = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mail", vbCr)
        Else
            fwAddr = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mail", vbCr)
        End If

        Dim targetPrimarySmtp As String = ""
        If Selection.TargetRecipient.TargetProxyAddresses IsNot Nothing AndAlso Selection.TargetRecipient.TargetProxyAddresses.Length <> 0 Then
            ' StartsWith here is case-sensitive, so only the upper-case "SMTP:" entry, the primary
            ' address, is picked; a list with no such entry leaves this Nothing.
            targetPrimarySmtp = Selection.TargetRecipient.TargetProxyAddresses.FirstOrDefault(Function(proxyAddress) proxyAddress.StartsWith("SMTP:"))
        End If

        If Not String.IsNullOrEmpty(fwAddr) Then
            If fwAddr.Contains(":") Then
                fwAddr = fwAddr.Split(CChar(":"))(1)
            End If

            ' The target SMTP is appended only together with a forwarding address, so a line has
            ' 8, 9 or 10 fields and a reader cannot take field 10 for granted.
            PUFLine += "|" & fwAddr

            If Not String.IsNullOrEmpty(targetPrimarySmtp) Then
                ' Substring(5) removes the five-character "SMTP:" prefix matched above.
                PUFLine += "|" & targetPrimarySmtp.Substring(5)
            End If
        End If

		If _MigrationPackage.IsDryRunMode Then
			' Dry runs write to a separate ".DryRun" file, so the real profile update file is left
			' untouched.
			PUF_FileName = PUF_FileName & ".DryRun"
		End If

        writer = Nothing
        ' Removing duplicates and appending happen inside the same MutexThis scope, which is keyed
        ' by a fixed name, so the read-rewrite-append sequence is kept together.
        Using New MutexThis("Ellerix.Migration.WriteProfileControlEntry")
            'Write entry to the profile control file
            Try
                ' Old lines are matched on source DN plus source primary SMTP, which is the
                ' seventh field of the line built above.
                Call RemoveDupePUFEntrys(SourceLDN, SourcePrimarySmtp, PUF_FileName)
                ' Use append mode when creating this file in every run
                writer = New StreamWriter(PUF_FileName, True)
                writer.WriteLine(PUFLine)
                writer.Close()
                writer.Dispose()
            Catch ex As Exception
                ' Closing is attempted on failure and any error from that, including a writer that
                ' was never created, is ignored. The caller gets a WritePUFException that carries
                ' the line.
                Try
                    writer.Close()
                    writer.Dispose()
                Catch xexcp As Exception

                End Try

                Throw New WritePUFException("Failed to write PUF entry: " & PUFLine, ex, PUFLine)
            End Try
        End Using

        Return PUFLine
    End Function

	Private Sub RemoveDupePUFEntrys(ByVal SourceUserDN As String, ByVal targetSmtp As String, ByVal filePath As String)
		'Purpose:
		'	This sub routine should remove any dupe lines from the PUF.
		'

		If (String.IsNullOrEmpty(filePath)) Then
			' Empty arguments mean there is nothing to match on, so the file is left alone.
			Exit Sub
		End If
		If String.IsNullOrEmpty(SourceUserDN) Then
			Exit Sub
		End If

		Try
			Dim pufLines As New List(Of String)
			Dim Fileedited As Boolean = False
			Dim duplicateLines As New List(Of String)

			' ReadAllLines throws when the file does not exist yet, and the catch below ignores
			' it, so a first write simply creates the file.
			pufLines.AddRange(File.ReadAllLines(filePath))
			If (pufLines Is Nothing) Then
				Exit Sub
			End If
			If (pufLines.Count = 0) Then
				Exit Sub
			End If

			For Each strline As String In pufLines
				' The match ignores case: the line must start with the source DN followed by "|",
				' and also contain the SMTP address between two pipes.
				If (strline.ToLower.StartsWith(SourceUserDN.ToLower + "|")) Then
					If (strline.ToLower.Contains(("|" & targetSmtp & "|").ToLower)) Then
						duplicateLines.Add(strline)
					End If
				End If
			Next

			If (Not duplicateLines.Count = 0) Then
				Fileedited = True
				For Each strline As String In duplicateLines
					' Remove takes out one occurrence per listed line; identical duplicates are
					' each listed, so all of them go.
					pufLines.Remove(strline)
				Next
			End If

			If (Fileedited = True) Then
				' The file is rewritten only when something was removed, so an unchanged file is
				' never touched.
				File.WriteAllLines(filePath, pufLines.ToArray)
			End If

			pufLines.Clear()
			duplicateLines.Clear()
		Catch ex As Exception
		End Try

	End Sub

    Private Sub ErrorEvent(ByVal selection As DomainObjects.MigrationSelection, ByVal Message As String, ByVal exp As Exception, Optional ByVal RaiseEvt As Boolean = False)
        Dim strMsg As String = String.Empty
        Dim MigrationEventStatus As TORRADORCommon.MigrationEventStatus
        Dim blncancel As Boolean


        ' Every failure inside, including a Nothing selection being dereferenced, is kept in
        ' _Exceptions instead of being thrown to the caller.
        Try
            'log timestamp of last error
            _LastErrorTime = DateTime.Now

            'save the error message so that it can be logged with logerror...
            If exp IsNot Nothing Then
                ' _LastErrorMessage keeps the full exception text so that later logging can report
                ' it after this call returns.
                _LastErrorMessage = Message & " - " & exp.ToString
            Else
                _LastErrorMessage = Message
            End If

            If _ApplicationLogInstalled = True Then
                ' Write and error log file.
                If Not _ApplicationLog Is Nothing Then
                    Try
                        strMsg = STR_TaskID & _TaskID & EvtLogSpace
                        strMsg += Message & EvtLogSpace
                        If Not exp Is Nothing AndAlso Not exp.Message = String.Empty Then
                            strMsg += exp.ToString() & EvtLogSpace
                        End If

                        ' In OEM mode the vendor name is replaced with strOEMName before the
                        ' recipient details are added.
                        If EnumAndConstant.GetOEMStatus AndAlso strMsg.ToLower.Contains("ellerix") Then
                            strMsg = strMsg.Replace("Ellerix", EnumAndConstant.strOEMName)
                        End If

                        strMsg += STR_EventAppliesTo & EvtLogSpace
                        If Not selection.SourceRecipient.DisplayName = String.Empty Then
                            strMsg += selection.SourceRecipient.DisplayName & EvtLogSpace
                        End If

                        ' Source DN and target DN are always appended; the display name line is
                        ' skipped when it is empty.
                        strMsg += STR_SourceUser & selection.SourceRecipient.DN & EvtLogSpace
                        strMsg += STR_TargetUser & selection.TargetRecipient.TargetDN & EvtLogSpace

                        ' Written as an Error entry with event id 900 to _ApplicationLog; a write
                        ' failure is stored in _Exceptions, and the event below is still raised.
                        Logger.Write(strMsg, EventLogEntryType.Error, 900, _ApplicationLog)
                    Catch ex As Exception
                        _Exceptions.Add(ex)
                    End Try
                End If
            End If

            If RaiseEvt Then
                blncancel = False
                MigrationEventStatus = New TORRADORCommon.MigrationEventStatus()
                MigrationEventStatus.HasError = True

                MigrationEventStatus.Errors.Error_ex = exp
                MigrationEventStatus.User_Details.UserDisplayName = selection.SourceRecipient.DisplayName
                MigrationEventStatus.User_Details.UserSourceDN = selection.SourceRecipient.DN
                MigrationEventStatus.Status = Message

                If exp IsNot Nothing Then
                    MigrationEventStatus.Status += " - " & exp.ToString
                End If

                MigrationEventStatus.StatusType = TORRADORCommon.MigrationEventStatus.StatusEventType.Error

                ' blncancel is passed by reference but is not read afterwards, so a handler that
                ' sets it does not affect this method.
                RaiseEvent Migration_Error(MigrationEventStatus, blncancel)
            End If
        Catch ex As Exception
            _Exceptions.Add(ex)
        End Try
    End Sub

End Class
