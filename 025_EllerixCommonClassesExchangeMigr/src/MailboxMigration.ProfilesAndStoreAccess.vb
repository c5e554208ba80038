' Builds or reuses MAPI profiles for the source and target sides of a mailbox migration, logs
' sessions on to them, opens the mailbox stores, and loads pluggable message processors from disk.
' Profile names are built from the server, the mailbox address and hash values, so the same inputs
' always lead back to the same profile; when a profile with that name already exists it is reused.
' The profile-creation methods record the chosen profile in the shared sourceProfile or
' targetProfile field and raise a status event on success. Errors are mostly returned as
' OperationResult values rather than thrown. Teardown releases folders, then stores, then
' sessions, and finally uninitializes the MAPI library.
Imports System.Diagnostics.CodeAnalysis
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.DirectoryServices
Imports System.Text.RegularExpressions

Imports Mapi.Net.Wrappers
Imports Mapi.Net.Profiles
Imports Mapi.NET
Imports Mapi.NET.Structs
Imports Mapi.NET.Wrappers.Properties
Imports Ellerix.Migration
Imports Ellerix.TORRADORCommon
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.Exchange
Imports Ellerix.CommonClasses.Exchange.Recipient
Imports Ellerix.CommonClasses.Exchange.SmtpAddressing
Imports Ellerix.CommonClasses.SharedApp
Imports TypelessCacheItem
Imports PSProxy = Ellerix.CommonClasses.PowerShellProxy
Imports Mapi.NET.Enums
Imports Ellerix.CommonClasses.Component

Imports Ellerix.Migration.IMessageCopyWrapper
Imports Mapi.NET.Structs.Retval
Imports Mapi.NET.Utils
Imports Mapi.NET.Addressing
Imports Ellerix.CommonClasses.Exchange.Recipient.ResultsPS
Partial Public Class MailboxMigration
	Implements IDisposable

#Region "Declarations"

#End Region

#Region "Methods"

#Region "Private Routines"

	''' <summary>
	''' Opens a mailbox store on an already logged-on session and returns success only once a folder
	''' in the store has been read. The store is assigned through the ByRef parameter before that
	''' check runs, so the caller may get a Store even when the result reports failure. When
	''' UseAdminPrivilege is set, EC_OPEN_DEFAULT_STORE_AS_ADMIN is added to the profile flags on
	''' every path.
	''' </summary>
	Private Function GetMailboxStore(ByVal Session As mapi.NET.Session, ByVal Mailbox As Mailbox, ByRef Store As mapi.NET.Store, Optional ByVal UseAdminPrivilege As Boolean = True) As OperationResult
		Dim op As OperationResult
		If Session Is Nothing Then
			op = New OperationResult(False, "GetMailboxStore", "Cannot get a mailbox store if the session object is null", New System.ArgumentNullException("Session"))
		Else
			Try

				' The named lock serializes store opens that go through this method, so at most
				' one open runs at a time under this name.
				Using mutex = New Ellerix.TORRADORCommon.EllerixMutex("Ellerix.GetMailboxStore.Mutex")
					' There are three ways to open the store: by SMTP address through the
					' autodiscover host with its credentials, or by mailbox DN and server name.
					' The DN path uses the alternate flag set (without MDB_ONLINE) only when the
					' UseAlternateMailboxFlags2010 control setting is true.
					If Not String.IsNullOrEmpty(Mailbox.AutoDiscoverHostOrURL) Then
						Store = Session.OpenExchangeMailbox(Mailbox.SMTP, Mailbox.AutoDiscoverHostOrURL, Mailbox.AutoDiscoverCreds, Flags.PR_PROFILE_OPEN_FLAGS.MDB_TEMPORARY Or IIf(UseAdminPrivilege, Flags.PR_PROFILE_OPEN_FLAGS.EC_OPEN_DEFAULT_STORE_AS_ADMIN, 0), Flags.OpenMsgStoreFlags.MDB_WRITE Or Flags.OpenMsgStoreFlags.MDB_NO_DIALOG Or Flags.OpenMsgStoreFlags.MDB_EXPLICIT_OFFLINE_FLAGS, Nothing, True)
					Else
						If (ObtainAppSetting("UseAlternateMailboxFlags2010", AppSettingType.Control, "Control", False, "")) Then
							Store = Session.OpenExchangeMailbox(Mailbox.MailboxDN, Mailbox.MailboxServerName, Flags.PR_PROFILE_OPEN_FLAGS.MDB_TEMPORARY Or IIf(UseAdminPrivilege, Flags.PR_PROFILE_OPEN_FLAGS.EC_OPEN_DEFAULT_STORE_AS_ADMIN, 0), Flags.OpenMsgStoreFlags.MDB_WRITE Or Flags.OpenMsgStoreFlags.MDB_NO_DIALOG Or Flags.OpenMsgStoreFlags.MDB_EXPLICIT_OFFLINE_FLAGS, True)
						Else
							Store = Session.OpenExchangeMailbox(Mailbox.MailboxDN, Mailbox.MailboxServerName, Flags.PR_PROFILE_OPEN_FLAGS.MDB_ONLINE Or Flags.PR_PROFILE_OPEN_FLAGS.MDB_TEMPORARY Or IIf(UseAdminPrivilege, Flags.PR_PROFILE_OPEN_FLAGS.EC_OPEN_DEFAULT_STORE_AS_ADMIN, 0), Flags.OpenMsgStoreFlags.MDB_WRITE Or Flags.OpenMsgStoreFlags.MDB_NO_DIALOG Or Flags.OpenMsgStoreFlags.MDB_EXPLICIT_OFFLINE_FLAGS, True)
						End If
					End If

					'Test that the store is usable.
					Using Folder As Folder = Store.WellKnownFolder(Store.WellKnownFolderTypes.IPMFolder, Flags.StoreOpenEntryFlags.MAPI_BEST_ACCESS)
						' Reading the IPM subtree's EntryID forces a real call against the store,
						' so an unusable store throws here inside the Try and is reported as a
						' failure instead of failing later.
						Dim ID As ByteArrayWrapper = Folder.EntryID
					End Using
				End Using

				op = New OperationResult(True, "GetMailboxStore", String.Format("Successfully retrieved the mailbox store: MailboxDN={0}", Mailbox.MailboxDN))
			Catch ex As Exception
				op = New OperationResult(False, "GetMailboxStore", String.Format("An error occurred when attempting to get the mailbox store: MailboxDN={0}", Mailbox.MailboxDN), ex)
			End Try

		End If

		Return op
	End Function

	Private Function GetProfileForDatabase(DatabaseDE As DirectoryEntry, ByRef p As Mapi.NET.Profiles.Profile) As OperationResult


		' Looks up the system mailbox for the database and rethrows its recorded error rather than
		' returning a failed result, so callers must expect an exception.
		Dim sysMbx As Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetails = LDAP.Utilities.SystemMailboxDetailsFromDatabase(DatabaseDE, _isOffice365)
		If sysMbx.HadError Then Throw sysMbx.Lasterror

		' Only the first system mailbox server is used. It is reduced to its uppercase short host
		' name, so "ex01.example.com" becomes "EX01".
		Dim mbxServerName As String = sysMbx.SystemMailboxServers(0).ToUpper
		If mbxServerName.Contains(".") Then
			mbxServerName = mbxServerName.Split("."c)(0)
		End If
		' The profile name has the form "SystemMailbox: EX01 {hhhhhhhh}", where the eight hex
		' digits are the hash of the lowercased system mailbox legacy DN. Different system
		' mailboxes on one server therefore get distinct names, and CreateMailboxProfile reuses a
		' profile that already has the name.
		Dim op = CreateMailboxProfile(String.Format("SystemMailbox: {0} {{{1:X8}}}", mbxServerName.ToUpper, sysMbx.SystemMailboxLegDn.ToLower.GetHashCode()), sysMbx.SystemMailboxServers(0), sysMbx.SystemMailboxServerLegDN, sysMbx.SystemMailboxLegDn, p, Nothing, True, Nothing)
		sysMbx = Nothing
		Return OP
	End Function

	''' <summary>
	''' Rebuilds MessageProcessors from every DLL in the Processors folder under the application
	''' directory. If that folder is absent, the list stays empty.
	''' </summary>
	Private Sub LoadProcessors()
		' The SortedList is keyed by each processor's SequenceNumber, so enumerating it yields
		' processors in ascending sequence order.
		MessageProcessors = New SortedList(Of Integer, global.Migration.IMessageProcessor)

		If Directory.Exists((String.Format("{0}\Processors", My.Application.Info.DirectoryPath))) Then
			' Adding Processors to the private probing path lets the runtime resolve dependencies
			' that the plug-in assemblies keep in the same folder.
			AppDomain.CurrentDomain.AppendPrivatePath("Processors")
			For Each assy In Directory.GetFiles(String.Format("{0}\Processors", My.Application.Info.DirectoryPath), "*.dll")
				Try
					Dim processorAssembly = Assembly.LoadFile(assy)

					'look for a valid type 
					Dim exportedTypes() = processorAssembly.GetExportedTypes
					' Any exported type that implements an interface named IMessageProcessor is
					' instantiated. A duplicate SequenceNumber makes Add throw, which abandons the
					' rest of that assembly's types but keeps processors already added.
					For Each Type In exportedTypes
						Dim processorInterface = Type.GetInterface("IMessageProcessor")
						If processorInterface IsNot Nothing Then
							Dim processor = DirectCast(processorAssembly.CreateInstance(Type.FullName), global.Migration.IMessageProcessor)
							MessageProcessors.Add(processor.SequenceNumber, processor)
						End If
					Next
					processorAssembly = Nothing
				Catch ex As Exception
					' A failure to load one assembly is appended to UnhandledExceptions.txt, and
					' the loop continues with the next file.
					File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.LoadProcessors{2}{3}Failed to load message processors from: {4}; ERROR: {5}{6}{7}", Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, assy, ex.Message, vbCrLf, vbCrLf))
				End Try
			Next
		End If
	End Sub

	''' <summary>
	''' Checks the message class against the configured MessageClassesAlwaysCopied list, ignoring
	''' case. The list is read from settings once and then kept in the cached string.
	''' </summary>
	Private Function MessageClassIsAlwaysCopied(ByVal MessageClass As String) As Boolean
		If String.IsNullOrEmpty(MessageClassesAlwaysCopied) Then
			Dim mccListFromConfig() As String = ObtainAppSetting("MessageClassesAlwaysCopied", AppSettingType.MultiString, "Control", False, "")
			' The entries are joined and wrapped with carriage returns, for example
			' "\rIPM.Note\rIPM.Task\r". Searching for "\r" + class + "\r" then matches whole
			' entries only, so "IPM.Not" does not match "IPM.Note". An empty setting still caches
			' "\r\r", which is not empty, so the setting is not read again.
			MessageClassesAlwaysCopied = String.Format("{0}{1}{2}", vbCr, String.Join(vbCr, mccListFromConfig), vbCr)
		End If

		Return MessageClassesAlwaysCopied.IndexOf(String.Format("{0}{1}{2}", vbCr, MessageClass, vbCr), StringComparison.OrdinalIgnoreCase) >= 0
	End Function
	''' <summary>
	''' Copy the delegates from one folder to another - This is called internally by the migration itself
	''' </summary>
	''' <param name="FolderWithDelegates"></param>
	''' <param name="DelegateFolderSession"></param>
	''' <param name="TargetFolder"></param>
	''' <param name="TargetFoldersSession"></param>
	''' <returns></returns>
	Private Function PersistDelegatesOnFolder(ByVal FolderWithDelegates As mapi.NET.Folder, ByVal DelegateFolderSession As mapi.NET.Session, ByVal TargetFolder As mapi.NET.Folder, ByVal TargetFoldersSession As mapi.NET.Session) As Boolean
		Try

			'Get the ACL for the source folder

			Dim delegates As New List(Of Mapi.Net.Wrappers.AccessControlEntry)()
			Dim allDelegates As New List(Of Mapi.Net.Wrappers.AccessControlEntry)()

			' Anonymous and Default entries are written straight onto the target folder. Named
			' delegates are collected instead and go to the delegate cache.
			For Each d As Wrappers.AccessControlEntry In FolderWithDelegates.IteratePermissions()
				If d.IsAnonymous OrElse d.IsDefault Then
					TargetFolder.SetPermissions(New Wrappers.AccessControlEntry() {d})
				Else
					' allDelegates keeps only the source folder's named entries for the detail
					' record. delegates also receives the target's own entries below, so the cache
					' holds both sets.
					allDelegates.Add(d)
					delegates.Add(d)
				End If
			Next

			'Get the ACL for the target folder

			Try
				' A failure to read the target folder's permissions is ignored, and only the
				' source delegates are cached.
				For Each d As Wrappers.AccessControlEntry In TargetFolder.IteratePermissions()
					If Not (d.IsAnonymous OrElse d.IsDefault) Then
						delegates.Add(d)
					End If
				Next
			Catch ex As Exception
			End Try

			'Cache the delegates for the target folder

			If Not delegates.Count = 0 Then
				' The cache is loaded before adding and saved afterwards. Entries are keyed by the
				' target folder's EntryID, and _hasDelegates marks that at least one delegate was
				' cached.
				DelegateCache.LoadCache()
				For Each item In delegates
					DelegateCache.AddDelegate(TargetFolder.EntryID, DelegateCacheItem.FromACE(item))
				Next
				DelegateCache.SaveChanges()
				_hasDelegates = True
			End If

			Dim folderPath = FolderWithDelegates.FolderPathName
			' The detail record is keyed by the source folder path, so handling the same path
			' again replaces the earlier record.
			_delegateDetail(folderPath) = New DelegateDetailRecord(folderPath, FolderWithDelegates.EntryID.ToString, allDelegates)
			Return True
		Catch ex As Exception
			File.AppendAllText(String.Format("{0}\UnhandledExceptions.txt", My.Application.Info.DirectoryPath), String.Format("{0:s}:: {1} - Current Method: MailboxMigration.PersistDelegatesOnFolder{2}{3}{4}{5}{6}{7}",
																																Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, ex.Message, vbCrLf, vbCrLf, vbCrLf))

			Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
				' The FailMailboxOnDelegatePersistenceFailure control value defaults to True. When
				' it is false, the result is built with Success True, and RaiseErrorEvent then
				' raises nothing, so the failure is only written to the exception log.
				If CBool(key.GetValue("FailMailboxOnDelegatePersistenceFailure", True)) Then
					RaiseErrorEvent(New OperationResult(False, "PersistDelegatesOnFolder", String.Format("Failed to save the folder delegates to the target folder.  {0}", ex.Message), ex))
				Else
					RaiseErrorEvent(New OperationResult(True, "PersistDelegatesOnFolder", String.Format("Failed to save the folder delegates to the target folder.  {0}", ex.Message), ex))
				End If
			End Using

		End Try
	End Function 'PersistDelegatesOnFolder

	''' <summary>
	''' Forwards only failed results as OperationException events, passing the current
	''' CancelOperations value along with the result.
	''' </summary>
	Private Sub RaiseErrorEvent(ByVal Op As OperationResult)
		If Not Op.Success Then
			RaiseEvent OperationException(Op, CancelOperations)
		End If
	End Sub

	''' <summary>
	''' Logs the session on to its profile with an explicit profile and as an NT service. With
	''' ShowLogonUI false, MAPI_NO_MAIL is added instead of MAPI_LOGON_UI so no interactive prompt
	''' or tray entry appears.
	''' </summary>
	Private Function SessionLogon(ByVal Session As mapi.NET.Session, Optional ByVal ShowLogonUI As Boolean = False, Optional inlineCreds As NetworkCredential = Nothing) As OperationResult
		Dim op As OperationResult
		If Session Is Nothing Then
			op = New OperationResult(False, "SessionLogon", "Cannot logon if the Session object is null", New System.ArgumentNullException("Session"))
		Else
			Try
				Dim logonFlags As Flags.MapiLogonFlags
				If ShowLogonUI Then
					logonFlags = Flags.MapiLogonFlags.MAPI_LOGON_UI Or Flags.MapiLogonFlags.MAPI_NT_SERVICE Or Flags.MapiLogonFlags.MAPI_EXTENDED Or Flags.MapiLogonFlags.MAPI_EXPLICIT_PROFILE
				Else
					logonFlags = Flags.MapiLogonFlags.MAPI_NT_SERVICE Or Flags.MapiLogonFlags.MAPI_EXTENDED Or Flags.MapiLogonFlags.MAPI_EXPLICIT_PROFILE Or Flags.MapiLogonFlags.MAPI_NO_MAIL	'Eliminates the UI tray entry
				End If

				' Credentials are assigned before every logon, so passing Nothing clears any
				' credentials left from an earlier call.
				Session.LogonCredentials = inlineCreds
				Dim HResult As Structs.HResult = Session.Logon(logonFlags)
				If HResult.Success Then
					op = New OperationResult(True, "SessionLogon", String.Format("Logged on to the supplied profile: {0}", Session.Profile.Name))
				Else
					' A failed HRESULT is turned into an exception using the session's last MAPI
					' error, so the result carries the provider's error text.
					op = New OperationResult(False, "SessionLogon", String.Format("Failed to log on to the supplied profile: {0}", Session.Profile.Name), HResult.Exception(AddressOf Session.IMapiSession.GETLASTERROR, ""))
				End If
			Catch ex As Exception
				op = New OperationResult(False, "SessionLogon", String.Format("An error occurred when attempting to log on to the supplied profile: {0}", Session.Profile.Name), ex)
			End Try
		End If

		Return op
	End Function

	Private Sub StatusEventDelegateHandler(ByVal EventType As MailboxMigration.EventTypes, ByVal EventMessage As String, ByVal EventData As Hashtable)
		' Re-raises status events from helper code as this class's StatusEvent, attaching the
		' current CancelOperations value.
		RaiseEvent StatusEvent(EventType, EventMessage, EventData, CancelOperations)
	End Sub

	Private ReadOnly Property TargetMailboxSize() As Long
		Get
			' Reads the store size from targetStore, so the target store must already be open.
			Return targetStore.StoreSizeEx
		End Get
	End Property

	''' <summary>
	''' Appends one timestamped entry to a per-mailbox log under "Folder Detail Logs" in the user's
	''' Documents folder, creating the folder on first use. Passing LineTerminator False leaves the
	''' line open so the next call continues it.
	''' </summary>
	Private Sub WriteFolderDetailLog(ByVal msg As String, Optional ByVal LineTerminator As Boolean = True)
		If Not Directory.Exists(String.Format("{0}\Folder Detail Logs", System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal))) Then
			Directory.CreateDirectory(String.Format("{0}\Folder Detail Logs", System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)))
		End If

		' The file is named after the source mailbox owner with any "DRYRUNUSER_" prefix removed,
		' so dry runs and real runs of the same mailbox write to the same log. sourceStore must be
		' open.
		File.AppendAllText(String.Format("{0}\Folder Detail Logs\{1} - Folder Detail.log", System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal), sourceStore.MailboxOwnerName.Replace("DRYRUNUSER_", "")), String.Format("{0:s}:: {1} - {2}{3}", Now, Process.GetCurrentProcess.ProcessName, msg, IIf(LineTerminator, vbCrLf, "")))
	End Sub

#End Region

	''' <summary>
	''' Creates or reuses a DN-based profile for the source or target side, chosen by Focus. Focus
	''' also selects the matching Outlook Anywhere settings and a lock name, so source and target
	''' profile creation use separate locks.
	''' </summary>
	Public Function CreateLegacyProfile(ByVal Focus As Focus, ByVal ExchServerName As String, ByVal SysMbxDN As String, ByVal SysMbxServerDN As String) As OperationResult
		Dim roh As Mapi.Net.Profiles.OutlookAnywereSettings
		Dim lockName As String
		Select Case Focus
			Case focus.Source
				lockName = "Ellerix.Migration.SourceProfile.Create"
				roh = sourceROH
			Case focus.Target
				lockName = "Ellerix.Migration.TargetProfile.Create"
				roh = targetROH
		End Select
		Using mutex = New Ellerix.TORRADORCommon.EllerixMutex(lockName)

			Dim profilename As New Text.StringBuilder
			profilename.Append("PS: ")
			If ExchServerName.Contains(".") Then
				If ExchServerName.Contains("@") Then
					Dim domainLabel As String = ExchServerName.Substring(ExchServerName.IndexOf("@") + 1)
					domainLabel = domainLabel.Substring(0, domainLabel.IndexOf("."))
					profilename.Append(domainLabel)
				Else
					profilename.Append(ExchServerName.Substring(0, ExchServerName.IndexOf(".")))
				End If
			Else
				profilename.Append(ExchServerName)
			End If
			' A hex hash of the lowercased system mailbox DN follows, so different mailboxes
			' behind one server get different profile names.
			profilename.Append("/").Append(SysMbxDN.ToLower.GetHashCode().ToString("X"))

			' Flag bit 1 marks Outlook Anywhere as enabled and adds the proxy details to the name.
			' For example, Flags = 3 appends "/OA/<proxy hash>/SSL/0x<auth type>", while Flags = 1
			' gives "/NoSSL" in its place.
			If roh IsNot Nothing AndAlso (roh.Flags And 1) = 1 Then
				profilename.Append("/OA")
				profilename.Append("/").Append(roh.ServerName.ToLower.GetHashCode.ToString("X"))
				If (roh.Flags And 2) = 2 Then
					profilename.Append("/SSL")
				Else
					profilename.Append("/NoSSL")
				End If
				profilename.Append("/0x").Append(CInt(roh.AuthenticationType).ToString("X"))
			End If
			Dim p = Mapi.NET.Profiles.Profiles.GetOrCreateProfile(profilename.ToString)
			Select Case Focus
				Case MailboxMigration.Focus.Source
					sourceProfile = p
				Case MailboxMigration.Focus.Target
					targetProfile = p
			End Select
			' The profile is stored in the focus field both before and after CreateMailboxProfile.
			' The status event is raised only when the result converts to success.
			Dim op = CreateMailboxProfile(profilename.ToString, ExchServerName, SysMbxServerDN, SysMbxDN, p, roh, True, Nothing)
			Select Case Focus
				Case MailboxMigration.Focus.Source
					If op Then
						DoStatusEvent(MailboxMigration.EventTypes.SourceProfileCreated, String.Format("{0}: {1}", MailboxMigration.EventTypes.SourceProfileCreated, op.ResultMessage), CancelOperations, New DictionaryEntry() {New DictionaryEntry("profilename", profilename)})
					End If
					sourceProfile = p
				Case MailboxMigration.Focus.Target
					If op Then
						DoStatusEvent(MailboxMigration.EventTypes.TargetProfileCreated, String.Format("{0}: {1}", MailboxMigration.EventTypes.TargetProfileCreated, op.ResultMessage), CancelOperations, New DictionaryEntry() {New DictionaryEntry("profilename", profilename)})
					End If
					targetProfile = p
			End Select
			Return op
		End Using
	End Function
	''' <summary>
	''' Creates a profile containing one Exchange mailbox service, or returns the existing profile
	''' of that name without changing it. The existing-profile branch never adds a mailbox, so a
	''' reused profile keeps whatever services it already has.
	''' </summary>
	Public Function CreateMailboxProfile(ByVal Profilename As String, ByVal ExchangeServer As String, ByVal ExchangeServerDN As String, ByVal MailboxDN As String, ByRef Profile As mapi.NET.Profiles.Profile, Optional ROHSettings As Mapi.Net.Profiles.OutlookAnywereSettings = Nothing, Optional EncryptRPC As Boolean = False, Optional AdditionalProps As List(Of PropValue) = Nothing) As OperationResult
		Dim op As OperationResult
		Try
			If AdditionalProps Is Nothing Then
				AdditionalProps = New List(Of PropValue)
			End If
			' A database DN ending in "/cn=Microsoft Private MDB" is cut back to its server DN.
			' For example ".../cn=EX01/cn=Microsoft Private MDB" becomes ".../cn=EX01".
			If ExchangeServerDN.EndsWith("/cn=Microsoft Private MDB") Then
				ExchangeServerDN = ExchangeServerDN.Remove(ExchangeServerDN.IndexOf("/cn=Microsoft Private MDB", StringComparison.OrdinalIgnoreCase))
			End If
			If Not mapi.NET.Profiles.Profiles.ProfileExists(Profilename) Then
				Try

					Profile = mapi.NET.Profiles.Profiles.CreateProfile(Profilename)
					Dim mbx As mapi.NET.Wrappers.MsgServiceAdminWrapper = Profile.AddExchangeMailbox(ExchangeServer, ExchangeServerDN, MailboxDN, ROHSettings, EncryptRPC, AdditionalProps.ToArray, False, False, True, "", "")
					' AddExchangeMailbox returning Nothing is reported as failure. The profile
					' itself has already been created and is still assigned to Profile.
					If mbx IsNot Nothing Then
						op = New OperationResult(True, "CreateMailboxProfile", String.Format("Created profile: {0}", Profilename))
					Else
						op = New OperationResult(False, "CreateMailboxProfile", "Failed to create the Exchange Server profile. ")
					End If

				Catch ex As Mapi.Net.MapiException
					' MAPI errors are reported with their MAPI error string. Any other exception
					' falls to the outer handler, which reports the full exception text.
					op = New OperationResult(False, "CreateMailboxProfile", String.Format("Failed to create a profile named: {0}; ERROR: {1}", Profilename, ex.ErrorString), ex)
				End Try
			Else
				Profile = mapi.NET.Profiles.Profiles.GetProfile(Profilename)
				op = New OperationResult(True, "CreateMailboxProfile", String.Format("Using existing profile, {0}. ", Profilename))
			End If

		Catch ex As Exception
			op = New OperationResult(False, "CreateMailboxProfile", ex.ToString, ex)
		End Try

		Return op
	End Function

	''' <summary>
	''' Builds a profile from autodiscover XML, with a name that depends on the connection type.
	''' Office 365 profiles are named after the email address, on-premises ones after host and
	''' address, and MAPI/HTTP names end in "/MH".
	''' </summary>
	Public Function CreateProfile(ByVal Focus As Focus, ByVal AutoDiscoverXML As String, ByVal SmtpAddress As String, ByVal AutoDiscoverHostOrUrl As String, ByVal AutoDiscoverCreds As Net.NetworkCredential) As OperationResult

		Dim roh As Mapi.Net.Profiles.OutlookAnywereSettings

		Dim op As New OperationResult(False, "CreateProfile", "")
		Dim ADXml As String = AutoDiscoverXML

		Dim smtp As String = SmtpAddress
		If smtp.Length > 32 Then
			Dim s As String = String.Format("{0}…{1:X8}", smtp.Substring(0, 23), smtp.ToLower.GetHashCode)

		End If

		' Autodiscover failures arrive as text starting with "AUTODISCOVER ERROR" rather than XML,
		' and are returned as a failed result before any parsing.
		If ADXml.StartsWith("AUTODISCOVER ERROR") Then
			Return New OperationResult(False, "MailboxMigration.Logon", ADXml)
		End If
		Dim sb As New Text.StringBuilder
		sb.Append("PS:")
		Dim ADInfo = AutoDiscoverUtils.AutoDiscoverInfo.FromXML(ADXml, SmtpAddress, Nothing, "")
		If ADInfo.IsMapiHttp Then
			If ADInfo.IsOffice365 Then
				Dim email As String = ADInfo.EmailAddress
				' The name is limited to 52 characters: a 60-character address keeps its first 43
				' characters, then "…" and an 8-digit hex hash, giving 43 + 1 + 8 = 52.
				If email.Length > 52 Then
					email = String.Format("{0}…{1:X8}", email.Substring(0, 43), email.ToLower.GetHashCode)
				End If
				sb.Append(String.Format("O365:{0}/MH", email))
			Else
				Dim host As String = ADInfo.mapiHTTP.First().MapiHttpInternalMailboxUrl.Host

				Dim email As String = ADInfo.EmailAddress
				If String.IsNullOrEmpty(email) Then
					' With no address in the autodiscover data, a legacy DN is reduced to its last
					' cn value, so "/o=Org/ou=Site/cn=Recipients/cn=user1" gives "user1". Any
					' other text is used as given.
					If SmtpAddress.StartsWith("/o=", StringComparison.OrdinalIgnoreCase) Then
						email = Regex.Match(SmtpAddress, "/cn=[^/]+$", RegexOptions.IgnoreCase).Value.Substring(4)
					Else
						email = SmtpAddress
					End If
				End If
				' Host and address together are kept to 56 characters. For example, a 20-character
				' host with a 40-character address totals 60, so 40 - 13 = 27 characters are kept,
				' and "…" plus 8 hex digits bring the address to 36, giving 20 + 36 = 56.
				If email.Length + host.Length > 56 Then
					email = String.Format("{0}…{1:X8}", email.Substring(0, email.Length - (email.Length + host.Length - 47)), email.ToLower.GetHashCode)
				End If
				sb.Append(String.Format("{0}:{1}/MH", host, email))
			End If
		Else
			If ADInfo.IsOffice365 Then
				Dim email As String = ADInfo.EmailAddress
				' The limit is 56 characters here: 47 kept characters, the ellipsis and 8 hex
				' digits.
				If email.Length > 56 Then
					email = String.Format("{0}…{1:X8}", email.Substring(0, 47), email.ToLower.GetHashCode)
				End If
				'Use the one value entry method of creating a profile for Exchange Online access
				sb.Append(String.Format("O365:{0}", email))

			Else
				Dim host As String = AutoDiscoverUtils.ServerFromADXml(ADXml)
				' A server value containing "@" is replaced by the server expression from the same
				' XML.
				If host.Contains("@") Then
					host = AutoDiscoverUtils.ServerExprFromADXml(ADXml)
				End If
				Dim email As String = AutoDiscoverUtils.EmailAddressFromADXml(ADXml)
				If String.IsNullOrEmpty(email) Then
					If SmtpAddress.StartsWith("/o=", StringComparison.OrdinalIgnoreCase) Then
						email = Regex.Match(SmtpAddress, "/cn=[^/]+$", RegexOptions.IgnoreCase).Value.Substring(4)
					Else
						email = SmtpAddress
					End If
				End If
				' The same trimming applies with a 59-character limit. For example, a 15-character
				' host with a 50-character address totals 65, so 50 - 15 = 35 characters are kept,
				' and the address becomes 44 characters, giving 15 + 44 = 59.
				If email.Length + host.Length > 59 Then
					email = String.Format("{0}…{1:X8}", email.Substring(0, email.Length - (email.Length + host.Length - 50)), email.ToLower.GetHashCode)
				End If

				sb.Append(String.Format("{0}:{1}", host, email))
			End If
		End If
		Dim profilename As String = sb.ToString
		' A profile that already has this name is selected and returned at once, without adding a
		' mailbox or raising a status event.
		If Mapi.NET.Profiles.Profiles.ProfileExists(profilename) Then
			Select Case Focus
				Case focus.Source
					sourceProfile = Mapi.NET.Profiles.Profiles.GetOrCreateProfile(profilename)
					Return New OperationResult(True, "CreateMailboxProfile", String.Format("Existing source environment profile identified and selected for use: {0}", profilename))
				Case focus.Target
					targetProfile = Mapi.NET.Profiles.Profiles.GetOrCreateProfile(profilename)
					Return New OperationResult(True, "CreateMailboxProfile", String.Format("Existing target environment profile identified and selected for use: {0}", profilename))
			End Select
		End If

		Dim p = Mapi.NET.Profiles.Profiles.GetOrCreateProfile(profilename)
		Select Case Focus
			Case focus.Source
				sourceProfile = p
				roh = sourceROH
			Case focus.Target
				targetProfile = p
				roh = targetROH
		End Select

		' When the autodiscover data marks Microsoft Online, the mailbox is added without Outlook
		' Anywhere settings. Otherwise the focus side's settings are passed.
		If AutoDiscoverUtils.MSOnlineFromADXml(ADXml) Then

			Try
				If p.AddExchangeMailboxFromADXInfo(ADInfo, AutoDiscoverHostOrUrl, SmtpAddress, True, "", Nothing, "", Nothing, AutoDiscoverCreds) Then

					op = New OperationResult(True, "CreateO365MailboxProfile", String.Format("Created O365 profile: {0}", profilename))
				Else
					op = New OperationResult(False, "CreateO365MailboxProfile", "Failed to create the O365 mailbox profile. ")
				End If
			Catch ex As Exception

				op = New OperationResult(False, "CreateO365MailboxProfile", String.Format("Error adding mailbox to the O365 mailbox profile. {0}", ex.Message), ex)
			End Try
		Else
			Try

				If p.AddExchangeMailboxFromADXInfo(ADInfo, AutoDiscoverHostOrUrl, SmtpAddress, True, "", roh, "", Nothing, AutoDiscoverCreds) Then
					op = New OperationResult(True, "CreateMailboxProfile", String.Format("Created profile: {0}", profilename))
				Else
					op = New OperationResult(False, "CreateMailboxProfile", "Failed to create the mailbox profile. ")
				End If
			Catch ex As Exception

				op = New OperationResult(False, "CreateMailboxProfile", String.Format("Error adding mailbox to the mailbox profile. {0}", ex.Message), ex)
			End Try
		End If
		' The status event carries the profile name and is raised only when the mailbox was added
		' successfully.
		Select Case Focus
			Case focus.Source
				If op Then
					DoStatusEvent(MailboxMigration.EventTypes.SourceProfileCreated, String.Format("{0}: {1}", MailboxMigration.EventTypes.SourceProfileCreated, op.ResultMessage), CancelOperations, New DictionaryEntry() {New DictionaryEntry("profilename", sourceProfile.Name)})
				End If
			Case focus.Target
				If op Then
					DoStatusEvent(MailboxMigration.EventTypes.TargetProfileCreated, String.Format("{0}: {1}", MailboxMigration.EventTypes.TargetProfileCreated, op.ResultMessage), CancelOperations, New DictionaryEntry() {New DictionaryEntry("profilename", targetProfile.Name)})
				End If

		End Select
		Return op
	End Function

	''' <summary>
	''' Fetches autodiscover XML for the address, asking for MAPI/HTTP when the installed Outlook
	''' supports it, and passes it to the XML overload, which handles error replies and profile
	''' naming.
	''' </summary>
	Public Function CreateProfile(ByVal Focus As Focus, ByVal AutoDiscoverHostOrURL As String, ByVal SmtpAddress As String, ByVal AutoDiscoverCreds As Net.NetworkCredential) As OperationResult
		Dim ADXml As String = AutoDiscoverUtils.GetAutoDiscoverXML(SmtpAddress, AutoDiscoverHostOrURL, AutoDiscoverCreds, AutoDiscoverUtils.OutlookSupportsMapiHttp(), "", False, False, Nothing)
		Return CreateProfile(Focus, ADXml, SmtpAddress, AutoDiscoverHostOrURL, AutoDiscoverCreds)
	End Function
	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Resume Next lets each release run even if an earlier one throws. Folders are released
		' before their stores and stores before their sessions, and the MAPI library is
		' uninitialized last. The disposed flag is set whether or not disposing is true.
		If Not Me.disposedValue Then
			If disposing Then
				On Error Resume Next
				If sourceIPMSubTree IsNot Nothing Then sourceIPMSubTree.Dispose()
				If targetIPMSubTree IsNot Nothing Then targetIPMSubTree.Dispose()

				If sourceStore IsNot Nothing Then sourceStore.Dispose()
				If targetStore IsNot Nothing Then targetStore.Dispose()
				If sourceSession IsNot Nothing Then sourceSession.Dispose()
				If Me.targetSession IsNot Nothing Then targetSession.Dispose()


				For Each processor In MessageProcessors.Values
					' Each loaded processor is cast to IDisposable and disposed. A processor that
					' does not implement it throws here, and the error is skipped by Resume Next.
					DirectCast(processor, IDisposable).Dispose()
				Next

				Mapi.NET.Utils.Utils.Uninitialize(False)
				On Error GoTo 0
			End If

		End If
		Me.disposedValue = True
	End Sub

#End Region

End Class
