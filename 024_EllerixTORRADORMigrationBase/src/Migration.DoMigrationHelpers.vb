' Helper steps for a mailbox migration run, each handling one stage for a single
' MigrationSelection. The stages are checking the source and target AD accounts and mail stores,
' opening remote PowerShell sessions, creating or merging the target mailbox, preparing ADC
' attributes and logging directory state. Each stage function clears shouldReturn on entry and
' sets it only when the migration should stop; the returned RunState (Failed, Failed_RollBack,
' RemotePowerShellNotReady and so on) then says how it stopped. Mailbox creation records in a .dat
' file beside the package file whether the mailbox is new, and source verification reads that same
' file. The class fields _Exchange10SourceHelper, _Exchange10Helper and Ellerix365Proxy hold the
' sessions opened here.
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Microsoft.Exchange.Management.Automation
Imports Microsoft.Win32
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.Ex2010Administration
Imports Ellerix.Ex2010Administration.Enumerations
Imports Ellerix.Ex2010Administration.StructuresAndTypes
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.Exceptions
Imports Ellerix.TORRADORCommon.StructuresAndTypes
Imports Ellerix.TORRADORExchangeInterope365
Imports Ellerix.MSOL
Imports Ellerix.MSSCReg.SolutionSettings.DataStructuresAndEnums
Imports Ellerix.ScriptExecutors.HeadlessPowerShell
Imports EllerixMigrationModule.EllerixHelper

Partial Public Class Migration

#Region " DoMigration() Helper Methods "

  ''' <summary>
  ''' Creates the target mailbox unless one already exists, in which case the existing mailbox is
  ''' merged. TargetExists takes the merge branch, Processing and Unknown are rejected with a
  ''' rollback, and every other merge state mailbox-enables the target account.
  ''' </summary>
  Private Function DoMigration_DoMailboxCreate(ByVal Selection As MigrationSelection,
    ByRef shouldReturn As Boolean) As RunState

    shouldReturn = False
    StatusEvent(Selection, STR_InspectingTargetWindowsAccountForMailboxAssignme, True, InformationalEventID.Inspection)

    If (Selection.MailboxMergeState <> MailboxState.TargetExists AndAlso
        Selection.MailboxMergeState <> MailboxState.Processing AndAlso
        Selection.MailboxMergeState <> MailboxState.Unknown) Then
      StatusEvent(Selection, STR_MailboxEnablingTargetWindowsAccount, True, InformationalEventID.Inspection)

      ' Only Ex2007, Ex2013 and Ex2019 targets wait before creation; Ex2010 and Ex2016 targets go
      ' straight on. Any exception from reading the delay setting or sleeping is swallowed, so
      ' creation then goes ahead without the pause.
      If _
          _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Ex2007 _
          OrElse _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Ex2013 _
          OrElse _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Ex2019 Then
        Try
          Dim CreateMailboxDelay = CInt(ObtainAppSetting("Ex2007CreateMailboxDelay", AppSettingType.Integer,
            "Control", False, ""))
          StatusEvent(Selection, "Waiting " & CreateMailboxDelay.ToString & " milliseconds for DC to GC replication before creating mailbox...", True, InformationalEventID.AdditionalInspection)
          Thread.Sleep(CreateMailboxDelay)
        Catch
        End Try
      End If


      Dim aliasError As String = Nothing
      Dim mailboxAlias As String = GetAlias(Selection, aliasError)

      ' GetAlias signals failure by returning Nothing, with the reason in aliasError; an empty
      ' string is not treated as a failure here.
      If mailboxAlias Is Nothing Then
        ErrorEvent(Selection, aliasError, Nothing, False)
        shouldReturn = True
        Return RunState.Failed
      Else
        ' The pattern is tested against the enum name, so names ending in 2007, 2010, 2013, 2016,
        ' 2019 or 365 (for example "Ex2013" or "Office365") have spaces stripped from the alias;
        ' "a b c" becomes "abc".
        If _
            Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$|2007$|365$") _
            AndAlso mailboxAlias.Contains(" ") Then
          StatusEvent(Selection, "The mailnickname value " & mailboxAlias & " contains one of more spaces and needs to be corrected. Removing all spaces from the mailnickname property",
            True, InformationalEventID.AdditionalInspection)

          mailboxAlias = mailboxAlias.Replace(" ", "")
        End If

        ' For intra-org runs the alias from GetAlias is discarded and replaced by the target's
        ' sAMAccountName, so both values end up equal. GetAlias must still have succeeded above
        ' for this branch to be reached.
        If ObtainAppSetting("ForceIntraOrg", AppSettingType.Boolean, "Control", False, "") = True OrElse _
            MigrationPackage.MigrationType.IntraOrgMigration Then
          '' When Intraorg is enabled current objects sAMAccountName is out of sync with objects
          '' mailnickname value, We need to set these same.
          mailboxAlias = EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "sAMAccountName", vbCr)
          If String.IsNullOrEmpty(mailboxAlias) Then
            ErrorEvent(Selection, "Could not read the sAMAccountName value from the target object.", Nothing, False)
            shouldReturn = True
            Return RunState.Failed
          End If
          If mailboxAlias.Contains(" ") Then
            StatusEvent(Selection, "The mailnickname value " & mailboxAlias & " contains one of more spaces and needs to be corrected. Removing all spaces from the mailnickname property",
              True, InformationalEventID.AdditionalInspection)

            mailboxAlias = mailboxAlias.Replace(" ", "")
          End If
        End If

        Try
          ' On success the .dat file next to the package is loaded, MailBoxIsNew is set to True
          ' and the file is written back; the merge branch below writes False instead.
          DoCreateMailbox(Selection, mailboxAlias)

          StatusEvent(Selection, STR_MailboxEnablingTargetWindowsAccountComplete, True, InformationalEventID.Inspection)
          Using fp As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
            fp.GetDatafromFile(False)
            fp?.SetProp("MailBoxIsNew", True)
            fp?.WriteDataToFIle()
          End Using
        Catch ex1 As Exception
          ' The MailUser type error is only counted for Ex2007 targets; on any other version, or
          ' for any other message, the code falls through to the generic rollback failure.
          If _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Ex2007 Then
            If ex1.Message.IndexOf("is of type MailUser", StringComparison.OrdinalIgnoreCase) >= 0 Then
              Dim Ex2007RestartThreshold As Integer =
                    CInt(ObtainAppSetting("Ex2007RestartThreshold", AppSettingType.Integer, "Control", False,
                      ""))

              ' The retry count is kept per source LegacyExchangeDN across restarts. With a
              ' threshold of 3, the first three failures return
              ' Ex2007EnvironmentNotReadyForMailbox so the account can be retried later, and the
              ' fourth becomes Failed_RollBack.
              Ex2007RestartCount(Selection.SourceRecipient.LegacyExchangeDN) += 1

              If Ex2007RestartCount(Selection.SourceRecipient.LegacyExchangeDN) <= Ex2007RestartThreshold Then
                shouldReturn = True
                Return RunState.Ex2007EnvironmentNotReadyForMailbox
              Else
                ErrorEvent(Selection,
                  "The target account has failed " & CStr(Ex2007RestartCount(Selection.SourceRecipient.LegacyExchangeDN)) &
                  " times when trying to create the mailbox, giving up for now.  You can restart this account " &
                  "manually using the console's 'Restart Failed' menu option if you like.", ex1, True)

                shouldReturn = True
                Return RunState.Failed_RollBack
              End If
            End If
          End If

          ErrorEvent(Selection, STR_MailboxEnablingOfTargetWindowsAccountFailed, ex1, True)
          shouldReturn = True
          Return RunState.Failed_RollBack
        End Try
      End If
    Else
      ' Processing and Unknown reach this branch through the outer condition and are treated as
      ' invalid; an explicit Exception instance is passed so the error event carries one.
      If Selection.MailboxMergeState = MailboxState.Processing OrElse Selection.MailboxMergeState = MailboxState.Unknown Then
        ErrorEvent(Selection, "The target mailbox creation state is set to " & Selection.MailboxMergeState.ToString & " which is an invalid state for migration. Please contact Ellerix Support", New Exception(), False)
        shouldReturn = True
        Return RunState.Failed_RollBack
      End If
      StatusEvent(Selection, STR_TargetMailboxExistsAndWillBeMergedWithTheSourceP, True, InformationalEventID.Inspection)
      Using fp As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
        fp.GetDatafromFile(False)
        fp?.SetProp("MailBoxIsNew", False)
        fp?.WriteDataToFIle()
      End Using
    End If
    ' Both the success paths and the merge path arrive here with shouldReturn still False, so the
    ' Failed value is returned alongside a flag that does not request a stop.
    Return RunState.Failed
  End Function

  ''' <summary>
  ''' Opens a remote PowerShell session to the source Exchange only when the source version name
  ''' ends in 2010, 2013, 2016 or 2019. Any other version returns OK without a session.
  ''' </summary>
  Private Function DoMigration_SetupRemoteSourcePowerShell(ByVal Selection As MigrationSelection,
    ByRef shouldReturn As Boolean) As RunState
    shouldReturn = False
    Dim remoteHostName As String = String.Empty
    Try
      If Regex.IsMatch(_MigrationPackage.MigrationType.SourceExchangeVersion.ToString, "201[0369]$") Then
        ' A non-empty o365DirSynchSourcePowerShellHostName setting overrides the remote PowerShell
        ' host recorded on the source domain controller.
        If Not ObtainAppSetting("o365DirSynchSourcePowerShellHostName", AppSettingType.String, "Control",
          False, "") = String.Empty Then
          remoteHostName = ObtainAppSetting("o365DirSynchSourcePowerShellHostName", AppSettingType.String,
            "Control", False,
            "")
        Else
          remoteHostName = _MigrationPackage.SourceEnvironment.DomainController.Exchange2010OrHigher_PowerShellRemoteHost.ServerName
        End If

        StatusEvent(Selection, "Getting source remote Windows Power Shell instance on " & remoteHostName, True,
          InformationalEventID.InitPowerShell)

        ' The session is created with the source domain controller's credentials and stored in
        ' _Exchange10SourceHelper for later source-side commands.
        _Exchange10SourceHelper = New PowerShellHelper(remoteHostName,
          _MigrationPackage.SourceEnvironment.DomainController.Credentials)
        _Exchange10SourceHelper.Connect()
        StatusEvent(Selection, "Retrieved remote Windows Power Shell instance on " & remoteHostName, True,
          InformationalEventID.InitPowerShell)
      End If
    Catch ex As FileNotFoundException
      ErrorEvent(Selection,
        "An assembly is missing and could not be loaded. Please reinstall the application or restore the assembly Ex2010Administration.dll",
        ex, True)

      shouldReturn = True
      Return RunState.Failed_RollBack
    Catch ex As Exception
      StatusEvent(Selection,
        "Failed to get/open Remote Powershell (WinRM) session with " & remoteHostName & " - " & ex.Message.ToString,
        False,
        InformationalEventID.ErrorOccured, ex)

      shouldReturn = True
      Return RunState.RemotePowerShellNotReady
    End Try

    Return RunState.OK
  End Function

  ''' <summary>
  ''' Opens the PowerShell channel for the target: a WinRM session for Exchange 2010 and later, or a
  ''' proxy process for Office 365. Anything else returns OK without a session.
  ''' </summary>
  Private Function DoMigration_SetupRemoteTargetPowerShell(ByVal Selection As MigrationSelection,
    ByRef shouldReturn As Boolean) As RunState
    shouldReturn = False
    Dim remoteHostName As String = String.Empty
    Try
      ' AndAlso binds tighter than OrElse, so the WinRM session is opened when "noldap" is absent
      ' or present and False. A 2010-family target with noldap True skips both branches and
      ' returns OK.
      If Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") AndAlso
          (
            Selection.TargetRecipient.AdditionalProperties.ContainsKey("noldap") AndAlso
            Selection.TargetRecipient.AdditionalProperties("noldap") = False OrElse
            Not Selection.TargetRecipient.AdditionalProperties.ContainsKey("noldap")
          ) Then
        ' A non-empty Ex2010PSHost setting overrides the per-recipient TargetServerName as the
        ' host to connect to.
        If Not ObtainAppSetting("Ex2010PSHost", AppSettingType.String, "Control", False, "") = String.Empty Then
          remoteHostName = ObtainAppSetting("Ex2010PSHost", AppSettingType.String,
            "Control", False,
            "")
        Else
          remoteHostName = Selection.TargetRecipient.TargetServerName
        End If

        StatusEvent(Selection, "Getting remote Windows Power Shell instance on " & remoteHostName, True,
          InformationalEventID.InitPowerShell)

        _Exchange10Helper = New PowerShellHelper(remoteHostName,
          _MigrationPackage.TargetEnvironment.DomainController.Credentials)
        _Exchange10Helper.Connect()
        StatusEvent(Selection, "Retrieved remote Windows Power Shell instance on " & remoteHostName, True,
          InformationalEventID.InitPowerShell)
      ElseIf _MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365 Then
        If String.IsNullOrEmpty(MigrationPackage.TargetOffice365Info.Office365UserName) Then
          StatusEvent(Selection, "Getting remote Windows Power Shell instance with Office 365.", True,
            InformationalEventID.InitPowerShell)
        Else
          StatusEvent(Selection,
            "Getting remote Windows Power Shell instance with Office 365 as user " &
            MigrationPackage.TargetOffice365Info.Office365UserName, True, InformationalEventID.InitPowerShell)
        End If

        ' Failure to start the proxy is caught here, before the outer handlers, so it always
        ' reports RemotePowerShellNotReady rather than a rollback.
        Try
          Ellerix365Proxy = New PowershellProxyInstance
        Catch e As Exception
          ErrorEvent(Selection, "Could not launch the executable PowershellProxy.exe.", e, True)
          shouldReturn = True
          Return RunState.RemotePowerShellNotReady
        End Try
      End If
    Catch ex As FileNotFoundException
      ErrorEvent(Selection,
        "An assembly is missing and could not be loaded. Please reinstall the application or restore the assembly Ex2010Administration.dll",
        ex, True)

      shouldReturn = True
      Return RunState.Failed_RollBack
    Catch ex As Exception
      StatusEvent(Selection,
        "Failed to get/open Remote Powershell (WinRM) session with " & remoteHostName & " - " & ex.Message.ToString,
        False,
        InformationalEventID.ErrorOccured, ex)

      shouldReturn = True
      Return RunState.RemotePowerShellNotReady
    End Try

    Return RunState.OK
  End Function

  ''' <summary>
  ''' Derives a password string from the first 8 bytes of the Exchange organisation GUID, prefixed
  ''' with a fixed name, and optionally rewrites some punctuation depending on a per-user registry
  ''' flag.
  ''' </summary>
  Public ReadOnly Property Office365CalculatedPassword(ExchangeOrgGUID As Guid) As String
    Get
      Dim tmpPW As String = String.Empty
      Dim secName = "<PASSWORD_PREFIX>"
      ' Each byte is forced into the ASCII range: bytes below 33 get 33 added (5 becomes 38, "&"),
      ' bytes above 127 are halved with integer division (200 becomes 100, "d"), and the rest are
      ' kept. Only 8 bytes are decoded, and DEL, quote, apostrophe and backtick are then replaced
      ' by "?", "#", "&" and "T".
      tmpPW = secName & Text.Encoding.Default.GetString(ExchangeOrgGUID.ToByteArray.Select(
        Function(__) As Byte
                       If __ < 33 Then
                         Return __ + 33
                       ElseIf __ > 127 Then
                         Return __ \ 2
                       End If
                       Return __
                     End Function).ToArray(), 0, 8).Replace(vbNullChar, "!").Replace(Chr(127), "?").Replace("'", "&").Replace(Chr(34), "#").Replace("`", "T")

      Using regkey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
        ' When the registry key is missing or UseAlternateO365CalculatedPassword is false, the
        ' string above is returned unchanged.
        If regkey Is Nothing OrElse Not CBool(regkey.GetValue("UseAlternateO365CalculatedPassword", False)) Then
          Return tmpPW
        End If

        Dim pwBldr As New System.Text.StringBuilder(tmpPW)
        ' Each listed character is replaced by its code modulo 62, mapped onto A-Z, 0-9 or a-z.
        ' For example "%" is 37, giving "b", "<" is 60, giving "y", and "[" is 91, which leaves 29
        ' and gives "3". The loop modifies characters in place and never changes the length.
        For i As Integer = tmpPW.Length - 1 To 0 Step -1
          Select Case pwBldr.Chars(i)
            Case "%"c, "/"c, "<"c, ">"c, "["c, "\"c, "]"c, "{"c, "}"c
              Dim ord As Integer = Asc(pwBldr.Chars(i)) Mod 62
              '== 0-25 = A-Z, 26-35 = 0-9, 36-61 = a-z
              If ord < 26 Then
                pwBldr.Chars(i) = Chr(Asc("A") + ord)
              ElseIf ord >= 36 Then
                pwBldr.Chars(i) = Chr(Asc("a") + ord - 36)
              Else
                pwBldr.Chars(i) = Chr(Asc("0") + ord - 26)
              End If
            Case Else
          End Select
        Next

        tmpPW = pwBldr.ToString()
      End Using

      Return tmpPW
    End Get
  End Property

  ''' <summary>
  ''' Connects to and verifies the source AD account. Verification is skipped entirely once
  ''' IntraOrgMailboxGUIDsFlipped is set.
  ''' </summary>
  Private Function DoMigration_GetSourceADAccount(ByVal Selection As MigrationSelection,
    ByRef shouldReturn As Boolean) As RunState
    shouldReturn = False

    If Not GetWindowsAccount(Selection, FocusObject.Source) = WindowsAccountState.Connected Then
      ErrorEvent(Selection, STR_FailedToConnectToSourceWindowsAccountPleaseMakeS,
        New Exception(""), True)
      shouldReturn = True
      Return RunState.Failed
    Else
      Dim FailedVerifyExceptionMessage As String = String.Empty

      If (Not IntraOrgMailboxGUIDsFlipped AndAlso
          Not VerifyWindowsAccount(Selection, FocusObject.Source, FailedVerifyExceptionMessage) = VerifiedState.Verified) Then

        If _MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Ex2016 Then
          ErrorEvent(Selection, STR_SourceWindowsAccountFailedVerification55, New FailedVerifyException(FailedVerifyExceptionMessage), True)
        Else
          ' Outside legacy contact coexistence mode, two cases leave without an error and with
          ' shouldReturn False. The first is a source mailbox that no longer exists; the second is
          ' a .dat file that already records both the new backup user and the GUID swap time.
          If Not MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance Then
            If FailedVerifyExceptionMessage = STR_TheSourceMailboxNoLongerExistsThisCouldBeCausedB Then
              ' Do not generation an error AND do NOT mark this check as failed.
              ' This allows non-Mailbox migrations to mark the source object as disabled
              ' on the next verification pass.
              shouldReturn = False

              Exit Function
            Else
              Using fp As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                fp.GetDatafromFile(False)
                If (fp.HasProp("UsingNewBackupUserForCoexistence") AndAlso
                    fp.HasProp("BackupUserGUIDSwappedDateTime")) Then
                  '' Skip disabling the mailbox.
                  shouldReturn = False
                  Exit Function
                End If
              End Using
            End If
          End If
          ErrorEvent(Selection, STR_SourceWindowsAccountFailedVerification, New FailedVerifyException(FailedVerifyExceptionMessage), True)

        End If
        shouldReturn = True
        Return RunState.Failed
      End If
    End If
  End Function

  ''' <summary>
  ''' Connects to and verifies the target AD account. Objects already in ActionComplete or
  ''' MailboxRemovedOUMigration state skip verification and wait instead for an SMTP proxy address
  ''' to appear.
  ''' </summary>
  Private Function DoMigration_GetTargetADAccount(ByVal Selection As MigrationSelection,
    ByRef shouldReturn As Boolean) As RunState
    shouldReturn = False

    If Not GetWindowsAccount(Selection, FocusObject.Target) = WindowsAccountState.Connected Then
      ErrorEvent(Selection, STR_FailedToConnectToTargetWindowsAccountPleaseMakeS,
        New Exception(""), True)
      shouldReturn = True
      Return RunState.Failed
    Else
      Dim FailedVerifyExceptionMessage As String = String.Empty

      If Not Selection.MigratedState.CurrentState = MigrationState.ActionComplete AndAlso Not Selection.MigratedState.CurrentState = MigrationState.MailboxRemovedOUMigration Then
        If (Not IntraOrgMailboxGUIDsFlipped AndAlso
            Not VerifyWindowsAccount(Selection, FocusObject.Target, FailedVerifyExceptionMessage) = VerifiedState.Verified) Then
          ErrorEvent(Selection, STR_TargetWindowsAccountFailedVerification, New FailedVerifyException(FailedVerifyExceptionMessage), True)
          shouldReturn = True
          Return RunState.Failed
        End If
      Else
        'Work-around for SPLAT targets object GUID not being updated immediately after creation (2011-03-09),
        'Here we check to see the SMTP address in proxyAddresses has updated.....if not SLEEP waiting for replication to complete
        Dim de As DirectoryEntry = Selection.TargetRecipient.CurrentDirectoryObject
        ' Multiple proxyAddresses values are joined with commas so that one regex test covers all
        ' of them.
        Dim proxyAddressText As String = GetStringProp(de, "proxyAddresses", ",")
        Dim pWait = ObtainAppSetting("PostProvisioningWaitTimeSeconds", AppSettingType.Integer, "Control",
          False, "")
        ' A zero setting means the default of 30 seconds.
        If pWait = 0 Then
          pWait = 30
        End If

        Dim waitStart As Date = Now
        ' The match is case-sensitive, so only an uppercase "SMTP:" entry ends the wait. The
        ' timeout is checked before each one-second sleep, so with 30 seconds about 31 polls
        ' happen before the error.
        While Not Regex.IsMatch(proxyAddressText, "SMTP:")
          If Now.Subtract(waitStart).TotalSeconds > pWait Then
            'Timeout error if SPLAT object didn't update
            FailedVerifyExceptionMessage =
              "Validation of the target mailbox has failed after waiting for " & pWait &
              "seconds.  The target AD account is missing SMTP address types.  Check AD replication and Exchange server current DC/GCs for delays."
            ErrorEvent(Selection, FailedVerifyExceptionMessage, New FailedVerifyException(FailedVerifyExceptionMessage), True)
            shouldReturn = True
            Return RunState.Failed
          End If

          Thread.Sleep(1000)
          ' RefreshCache reloads the entry from the directory; without it the loop would keep
          ' re-reading the same cached proxyAddresses.
          de.RefreshCache()
          proxyAddressText = GetStringProp(de, "proxyAddresses", ",")
        End While
      End If
    End If

    Return RunState.OK
  End Function

  ''' <summary>
  ''' Looks up the source mailbox store and, unless the source is Ex2016, verifies it and stores it
  ''' on the source recipient. SrcMailStore is returned to the caller through ByRef even when
  ''' verification fails.
  ''' </summary>
  Private Function DoMigration_CheckSourceMailstore(ByVal Selection As MigrationSelection, ByRef SrcMailStore As ExStoreDB,
    ByRef shouldReturn As Boolean) As RunState
    shouldReturn = False

    SrcMailStore = GetMailboxStore(Selection, _MigrationPackage.SourceEnvironment.DomainController,
      FocusObject.Source)
    If Not SrcMailStore Is Nothing Then
      Dim FailedVerifyExceptionMessage As String = String.Empty

      ' Ex2016 sources skip store checking altogether, and Ellerix_SourceMailboxStore is not set
      ' for them.
      If Not _MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Ex2016 Then
        ' With LdapAndMapiOnly set, CheckMailStore is skipped but the store is still reported as
        ' verified and assigned. The third CheckMailStore argument is True here for the source and
        ' False on the target side.
        If Not ObtainAppSetting("LdapAndMapiOnly", AppSettingType.Boolean, "Control", False, "") Then
          If Not CheckMailStore(SrcMailStore, FailedVerifyExceptionMessage, True) Then
            ErrorEvent(Selection, STR_SourceMailboxStoreFailedVerification, New Exception(FailedVerifyExceptionMessage), True)
            shouldReturn = True
            Return RunState.Failed
          Else
            StatusEvent(Selection,
              "Source Mailbox Store (" & SrcMailStore.Name & ") verified at location " & SrcMailStore.ResolvedDBLocation,
              True, InformationalEventID.Inspection)
            Selection.SourceRecipient.Ellerix_SourceMailboxStore = SrcMailStore
          End If
        Else
          StatusEvent(Selection,
            "Source Mailbox Store (" & SrcMailStore.Name & ") verified at location " & SrcMailStore.ResolvedDBLocation,
            True, InformationalEventID.Inspection)
          Selection.SourceRecipient.Ellerix_SourceMailboxStore = SrcMailStore
        End If


      End If
    Else
      ' Any exception raised while reporting the missing store is collected in _Exceptions, so the
      ' failure state is still returned.
      Try
        ErrorEvent(Selection, STR_CouldNotLocateTheSourceMailboxStorePleaseMakeSur,
          New Exception("Store could not be verified in the directory."), True)
      Catch ex As Exception
        _Exceptions.Add(ex)
      End Try

      shouldReturn = True
      Return RunState.Failed
    End If

    ' A found store, verified or not, ends here with shouldReturn False.
    Return RunState.Failed
  End Function

  ''' <summary>
  ''' Same as the source store check but for the target, with no version exemption: the store is
  ''' verified unless LdapAndMapiOnly is set, then assigned to the target recipient.
  ''' </summary>
  Private Function DoMigration_CheckTargetMailstore(ByVal Selection As MigrationSelection, ByRef TrgMailStore As ExStoreDB,
    ByRef shouldReturn As Boolean) As RunState
    shouldReturn = False

    TrgMailStore = GetMailboxStore(Selection, _MigrationPackage.TargetEnvironment.DomainController,
      FocusObject.Target)
    If Not TrgMailStore Is Nothing Then
      Dim FailedVerifyExceptionMessage As String = String.Empty
      If Not ObtainAppSetting("LdapAndMapiOnly", AppSettingType.Boolean, "Control", False, "") Then
        If Not CheckMailStore(TrgMailStore, FailedVerifyExceptionMessage, False) Then
          ErrorEvent(Selection, STR_TargetMailboxStoreFailedVerification, New Exception(FailedVerifyExceptionMessage), True)
          shouldReturn = True
          Return RunState.Failed
        Else
          StatusEvent(Selection,
            "Target Mailbox Store (" & TrgMailStore.Name & ") verified at location " & TrgMailStore.ResolvedDBLocation,
            True, InformationalEventID.Inspection)
          Selection.TargetRecipient.Ellerix_TargetMailboxStore = TrgMailStore
        End If
      Else
        StatusEvent(Selection,
          "Target Mailbox Store (" & TrgMailStore.Name & ") verified at location " & TrgMailStore.ResolvedDBLocation,
          True, InformationalEventID.Inspection)
        Selection.TargetRecipient.Ellerix_TargetMailboxStore = TrgMailStore
      End If
    Else
      Try
        ErrorEvent(Selection, STR_CouldNotLocateTheTargetMailboxStorePleaseMakeSur, New Exception,
          True)
      Catch ex As Exception
        _Exceptions.Add(ex)
      End Try

      shouldReturn = True
      Return RunState.Failed
    End If

    Return RunState.Failed
  End Function

  ''' <summary>
  ''' Logs all source directory properties before any change; any exception is swallowed so a
  ''' logging failure never stops the migration.
  ''' </summary>
  Private Sub DoMigration_LogSourceStatePriorToMigration(ByVal Selection As MigrationSelection)
    Try
      StatusEvent(Selection,
        "Source Account properties prior to migration are as follows..." & vbNewLine & vbNewLine &
        EllerixADHelperClass.DirPropsToEventString(Selection.SourceRecipient.CurrentDirectoryObject) & _
        vbNewLine & vbNewLine, True, InformationalEventID.BeforeSourceAccountState)
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Logs the target's directory properties before migration, with the same swallow-all handling as
  ''' the source log.
  ''' </summary>
  Private Sub DoMigration_LogTargetStatePriorToMigration(ByVal Selection As MigrationSelection)
    Try
      StatusEvent(Selection,
        "Target Account properties prior to migration are as follows..." & vbNewLine & vbNewLine & _
        EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentDirectoryObject) & vbNewLine & _
        vbNewLine, True, InformationalEventID.BeforeTargetAccountState)
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Logs the coexistence (backup user) object only when one is attached to the target recipient,
  ''' using the before-target-state event ID.
  ''' </summary>
  Private Sub DoMigration_LogSourceBackupMailboxState(ByVal Selection As MigrationSelection)
    Try
      If Selection.TargetRecipient.CurrentCoexistanceObject IsNot Nothing Then
        StatusEvent(Selection, "Source Backup User Account properties are as follows..." & vbNewLine & vbNewLine &
          EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentCoexistanceObject) & vbNewLine &
          vbNewLine, True, InformationalEventID.BeforeTargetAccountState)
      End If
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' In ADC-assisted setups, DoADCProps is applied to the source and then the target directory
  ''' object. If the source call throws, the target is not attempted; either failure stops the run
  ''' with Failed and the exception kept in _Exceptions.
  ''' </summary>
  Private Function DoMigration_ADCMigrationPrep(ByVal Selection As MigrationSelection,
    ByRef shouldReturn As Boolean) As RunState
    shouldReturn = False

    'DirSync / ADC Assisted Migration
    If _MigrationPackage.UISettings.UICOExistenceSettings.HasADC = True Then
      Try
        Me.DoADCProps(Selection.SourceRecipient.CurrentDirectoryObject)
        Me.DoADCProps(Selection.TargetRecipient.CurrentDirectoryObject)
      Catch ex As Exception
        ErrorEvent(Selection, "Could not set ADC attributes to prevent ADC replication. The values must be set in an ADC assisted migration." &
            " Please review the error message, correct any issues, and restart this object again",
                   ex, True)

        _Exceptions.Add(ex)

        shouldReturn = True
        Return RunState.Failed
      End Try
    End If
    Return RunState.Failed
  End Function

#End Region

End Class
