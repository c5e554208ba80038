' Launches configured external scripts at stages of a mailbox migration, and copies identity data
' (SIDs and resolved account names) from a source recipient onto its target. RunScript picks the
' script settings for the requested stage from the migration options and starts a minimized,
' shell-executed process. For per-mailbox stages, the arguments first pass through
' ParseScriptParams, which replaces placeholder tokens with directory attribute values of the
' source or target object. PreserveIdentityData reads the source SID and, for non-2003 sources,
' the master account SID, then adds NTSID/NTUSER-style proxy addresses either in the directory or
' through the Office 365 mailbox update call. Failures are gathered in the shared _Exceptions list
' and reported through StatusEvent or ErrorEvent.
Imports System.DirectoryServices
Imports System.IO
Imports System.Security.Principal
Imports Ellerix.TORRADORCommon

Partial Public Class Migration
    Implements IDisposable

#Region "Member Variables"
#End Region

    ''' <summary>
    ''' Concatenates a "source-&gt;target" pair for each DirectoryProperty in Props, with no
    ''' separator between pairs: items A/B and C/D give "A-&gt;BC-&gt;D". Any exception yields an
    ''' empty string instead of a partial result.
    ''' </summary>
    Private Function ParseADPropErrors(ByVal Props As ArrayList, ByVal ParamArray arr() As String) As String
        Try
            Dim errors As String = String.Empty
            ' The For Each casts every element to DirectoryProperty. An element of another type
            ' throws, and the Catch below turns that into an empty result.
            For Each val As EllerixADHelperClass.EllerixADHelper.DirectoryProperty In Props
                errors &= val.SourceProp & "->" & val.TargetProp
            Next
            Return errors
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#Region "Routines Dealing with Setup/Teardown"

    ''' <summary>
    ''' Runs end of plugin tasks such as script executions
    ''' </summary>
    Public Function RunScript(ByVal Selection As DomainObjects.MigrationSelection, ByVal MigOptions As DomainObjects.MigrationOptions, ByVal mode As ScriptMode) As Boolean
        ' MigOptions is required in every mode. The pre-batch script may run without a selection
        ' because its arguments are passed verbatim and it skips the start and progress status
        ' events.
        If MigOptions Is Nothing Then Return False
        If Not mode = ScriptMode.PreBatchScript Then
            If Selection Is Nothing Then Return False
        End If
        Dim ProcessInfo As ProcessStartInfo = Nothing
        Dim waitforscript As Boolean = False
        ' Each case leaves ProcessInfo as Nothing when its script is disabled. Apart from the
        ' pre-batch case, missing settings also leave it Nothing, and the function then returns
        ' True without starting anything.
        Select Case mode
            Case ScriptMode.PreBatchScript
                ' Only the pre-batch stage returns False for absent script settings.
                If MigOptions.PreBatchScript Is Nothing Then Return False
                If MigOptions.PreBatchScript.RunScript Then
                    ProcessInfo = New ProcessStartInfo
                    ProcessInfo.ErrorDialog = False
                    ' Pre-batch arguments are used exactly as typed, with no token substitution,
                    ' since there is no mailbox selection to take values from.
                    ProcessInfo.Arguments = MigOptions.PreBatchScript.ScriptParameters
                    ' With shell execution, ScriptFile may be any file that has a registered
                    ' handler, not only an executable. The window style set after the Select
                    ' applies to this start.
                    ProcessInfo.UseShellExecute = True
                    ProcessInfo.FileName = MigOptions.PreBatchScript.ScriptFile
                    waitforscript = MigOptions.PreBatchScript.WaitForScript
                End If

            Case ScriptMode.PostMailboxScript
                Try
                    If Not MigOptions.PostMailboxScript Is Nothing Then
                        If MigOptions.PostMailboxScript.RunScript Then
                            ProcessInfo = New ProcessStartInfo
                            ProcessInfo.ErrorDialog = False
                            ' If ParseScriptParams fails as a whole, it returns an empty string,
                            ' and the script then runs with no arguments.
                            ProcessInfo.Arguments = ParseScriptParams(MigOptions.PostMailboxScript.ScriptParameters, Selection, mode)
                            ' The "ShowScriptParameters" control setting decides whether the
                            ' expanded arguments are echoed to the status log. A value that CBool
                            ' cannot convert throws, and the Catch below records and rethrows it.
                            If CBool(HelperClass.ObtainAppSetting("ShowScriptParameters", HelperClass.AppSettingType.ControlSetting, "Control", False, "")) Then
                                StatusEvent(Selection, "PostMailboxScript: The following are the parameters that will be passed the script: " & ProcessInfo.Arguments, True, 34455, Nothing)
                            End If
                            ProcessInfo.UseShellExecute = True
                            ProcessInfo.FileName = MigOptions.PostMailboxScript.ScriptFile
                            waitforscript = MigOptions.PostMailboxScript.WaitForScript
                        End If
                    End If
                Catch ex As Exception
                    ' The exception is recorded and then rethrown, so the caller sees the failure
                    ' and no script is started.
                    _Exceptions.Add(ex)
                    ProcessInfo = Nothing
                    Throw ex
                End Try


            ' The post-migration stage reads its settings from FinalizationScript; otherwise it is
            ' built the same way as the post-mailbox case.
            Case ScriptMode.PostMigrationScript
                Try
                    If Not MigOptions.FinalizationScript Is Nothing Then
                        If MigOptions.FinalizationScript.RunScript Then
                            ProcessInfo = New ProcessStartInfo
                            ProcessInfo.ErrorDialog = False
                            ProcessInfo.Arguments = ParseScriptParams(MigOptions.FinalizationScript.ScriptParameters, Selection, mode)
                            If CBool(HelperClass.ObtainAppSetting("ShowScriptParameters", HelperClass.AppSettingType.ControlSetting, "Control", False, "")) Then

                                StatusEvent(Selection, "PostMigrationScript: The following are the parameters that will be passed the script: " & ProcessInfo.Arguments, True, 34455, Nothing)
                            End If
                            ProcessInfo.UseShellExecute = True
                            ProcessInfo.FileName = MigOptions.FinalizationScript.ScriptFile
                            waitforscript = MigOptions.FinalizationScript.WaitForScript
                        End If
                    End If
                Catch ex As Exception
                    _Exceptions.Add(ex)
                    ProcessInfo = Nothing
                    Throw ex
                End Try

            ' The pre-mailbox stage is built the same way, from the PreMailboxScript settings.
            Case ScriptMode.PreMailboxScript
                Try
                    If Not MigOptions.PreMailboxScript Is Nothing Then
                        If MigOptions.PreMailboxScript.RunScript Then
                            ProcessInfo = New ProcessStartInfo
                            ProcessInfo.ErrorDialog = False
                            ProcessInfo.Arguments = ParseScriptParams(MigOptions.PreMailboxScript.ScriptParameters, Selection, mode)
                            If CBool(HelperClass.ObtainAppSetting("ShowScriptParameters", HelperClass.AppSettingType.ControlSetting, "Control", False, "")) Then
                                StatusEvent(Selection, "PreMailboxScript: The following are the parameters that will be passed the script: " & ProcessInfo.Arguments, True, 34455, Nothing)
                            End If
                            ProcessInfo.UseShellExecute = True
                            ProcessInfo.FileName = MigOptions.PreMailboxScript.ScriptFile
                            waitforscript = MigOptions.PreMailboxScript.WaitForScript
                        End If
                    End If
                Catch ex As Exception
                    _Exceptions.Add(ex)
                    ProcessInfo = Nothing
                    Throw ex
                End Try

        End Select
        ' Shared launch path for every stage that produced a ProcessInfo.
        If Not ProcessInfo Is Nothing Then
            ProcessInfo.WindowStyle = ProcessWindowStyle.Minimized
            Try

                Dim p As Process
                Try
                    ' Performance counter failures are only recorded and never stop the script
                    ' from starting.
                    If Me._PerfCountersInstalled Then
                        Me._PerfCounters(EnumAndConstant.PerfCounter_TotalScripts).Increment()
                    End If
                Catch ex As Exception
                    Me._Exceptions.Add(ex)
                End Try
                If Not mode = ScriptMode.PreBatchScript Then
                    StatusEvent(Selection, [Enum].GetName(GetType(ScriptMode), mode) & " is starting as follows: " & ProcessInfo.FileName & " " & ProcessInfo.Arguments, True, 400, ProcessInfo)
                End If
                ' Process.Start can return Nothing when no new process is started. The non-waiting
                ' branch checks for this before closing.
                p = Process.Start(ProcessInfo)
                ' Waits in 30-second slices and reports progress after each slice for per-mailbox
                ' stages. Traced through the loop, a script that runs 75 seconds produces three
                ' "still executing" messages: at 30, at 60, and at 75 when the wait returns on
                ' exit.
                If waitforscript Then
                    While Not p.HasExited
                        p.WaitForExit(30000)
                        If Not mode = ScriptMode.PreBatchScript Then
                            StatusEvent(Selection, [Enum].GetName(GetType(ScriptMode), mode) & " is still executing. ", True, 401, p)
                        End If
                    End While
                    Try
                        ' Only the pre-batch stage reports completion here.
                        If mode = ScriptMode.PreBatchScript Then StatusEvent(Selection, [Enum].GetName(GetType(ScriptMode), mode) & " Completed", True, 405, p)
                        ' Close releases the process handle only; by this point the script has
                        ' already exited.
                        p.Close()
                    Catch ex As Exception
                        Me._Exceptions.Add(ex)
                    End Try
                ElseIf Not p Is Nothing Then
                    ' When not waiting, the handle is released at once and the script keeps
                    ' running independently of the migration.
                    p.Close()
                End If
            Catch ex As Exception
                ' Launch failures, such as a missing script file, are recorded and rethrown to the
                ' caller.
                Me._Exceptions.Add(ex)
                Throw ex
            End Try
        End If

        ' True means no failure occurred, not necessarily that a script ran.
        Return True
    End Function

    ''' <summary>
    ''' Path holds the parameter string. The method loads the configured parameter definitions and
    ''' processes each enabled one whose FormattedId appears in the string. The first letter of the
    ''' parameter's Name selects the source ("S") or target ("T") directory object, and the value of
    ''' the attribute named by ReplacementParameter replaces every occurrence of the token, ignoring
    ''' case. Names that start with any other letter leave their token in place.
    ''' </summary>
    Private Function ParseScriptParams(ByVal Path As String, ByVal selection As DomainObjects.MigrationSelection, ByVal Mode As ScriptMode) As String
        Dim retval As String = Path
        Dim SParams As DomainObjects.ParametersCollection
        Try
            SParams = HelperClass.ScriptParameters
        Catch ex As Exception
            Try
                ' Appends a sortable timestamp, the process name, the message and a rewritten
                ' stack trace to ScriptErrors.txt in the application folder. Write errors are
                ' swallowed so that logging cannot replace the original failure.
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\ScriptErrors.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
            Catch
            End Try

            Me._Exceptions.Add(ex)
            ' If the definitions cannot be loaded, the method returns an empty string, so the
            ' script gets no arguments rather than unexpanded tokens.
            Return String.Empty
        End Try

        Try
            For Each param As DomainObjects.ScriptParameter In SParams
                If param.Enabled Then
                    ' Both this test and the Replace calls below ignore case, so a token matches
                    ' however it is cased in the parameter string.
                    If Path.ToUpper.Contains(param.FormattedId.ToUpper) Then
                        ' An empty Name makes Substring throw. The outer Catch then discards all
                        ' substitutions and returns an empty string.
                        Select Case param.Name.Substring(0, 1).ToUpper
                            Case "S"
                                Select Case Mode
                                    ' Source values are substituted only in these three
                                    ' per-mailbox modes; in any other mode the token stays as
                                    ' written.
                                    Case ScriptMode.PreMailboxScript, ScriptMode.PostMigrationScript, ScriptMode.PostMailboxScript
                                        If selection.SourceRecipient.CurrentDirectoryObject Is Nothing Then
                                            ' With no source directory object, the token is left
                                            ' unreplaced and reaches the script literally.
                                            Continue For
                                        End If
                                        ' RefreshCache reloads the attributes from the directory,
                                        ' so values written earlier in the migration are read
                                        ' rather than a stale cache.
                                        selection.SourceRecipient.CurrentDirectoryObject.RefreshCache()
                                        Dim retParamVal As String = String.Empty
                                        Try
                                            ' For a multi-valued attribute, PropertyIndex "-1"
                                            ' joins all values with JoinDelimiter, and any other
                                            ' index picks one value. For example, with three
                                            ' values, index "1" gives the second value and index
                                            ' "5" gives an empty string. For a single value, the
                                            ' index is ignored.
                                            If selection.SourceRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Count > 1 Then
                                                If param.PropertyIndex = "-1" Then
                                                    retParamVal = Join(selection.SourceRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Value, EnumAndConstant.JoinDelimiter)
                                                    retval = Replace(retval, param.FormattedId, retParamVal, 1, -1, CompareMethod.Text)
                                                ElseIf CInt(param.PropertyIndex) >= selection.SourceRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Count Then
                                                    retval = Replace(retval, param.FormattedId, String.Empty, 1, -1, CompareMethod.Text)
                                                Else
                                                    retParamVal = selection.SourceRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Item(CInt(param.PropertyIndex))
                                                    retval = Replace(retval, param.FormattedId, retParamVal, 1, -1, CompareMethod.Text)
                                                End If
                                            Else
                                                ' An attribute with no values makes Item(0) throw,
                                                ' which the Catch below turns into an empty
                                                ' replacement.
                                                retParamVal = selection.SourceRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Item(0)
                                                retval = Replace(retval, param.FormattedId, retParamVal, 1, -1, CompareMethod.Text)
                                            End If
                                        Catch ex As Exception
                                            Try
                                                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\ScriptErrors.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
                                            Catch
                                            End Try
                                            Me._Exceptions.Add(ex)
                                            ' A failed lookup removes the token, so the script
                                            ' receives an empty value instead of the literal
                                            ' placeholder.
                                            retval = Replace(retval, param.FormattedId, "", 1, -1, CompareMethod.Text)
                                        End Try
                                End Select
                            ' Mirrors the "S" case, but reads from the target recipient's
                            ' directory object.
                            Case "T"
                                If Mode = ScriptMode.PostMailboxScript OrElse Mode = ScriptMode.PostMigrationScript OrElse Mode = ScriptMode.PreMailboxScript Then
                                    If selection.TargetRecipient.CurrentDirectoryObject Is Nothing Then
                                        Continue For
                                    End If
                                    selection.TargetRecipient.CurrentDirectoryObject.RefreshCache()
                                    Try
                                        If selection.TargetRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Count > 1 Then
                                            Dim trgtParamVal As String
                                            If param.PropertyIndex = "-1" Then
                                                trgtParamVal = Join(selection.TargetRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Value, EnumAndConstant.JoinDelimiter)
                                                retval = Replace(retval, param.FormattedId, trgtParamVal, 1, -1, CompareMethod.Text)
                                            ElseIf CInt(param.PropertyIndex) >= selection.TargetRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Count Then
                                                retval = Replace(retval, param.FormattedId, String.Empty, 1, -1, CompareMethod.Text)
                                            Else
                                                trgtParamVal = selection.TargetRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Item(CInt(param.PropertyIndex))
                                                retval = Replace(retval, param.FormattedId, trgtParamVal, 1, -1, CompareMethod.Text)
                                            End If
                                        Else
                                            Dim trgtParamVal As String = selection.TargetRecipient.CurrentDirectoryObject.Properties(param.ReplacementParameter).Item(0)
                                            retval = Replace(retval, param.FormattedId, trgtParamVal, 1, -1, CompareMethod.Text)
                                        End If
                                    Catch ex As Exception
                                        Try
                                            IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\ScriptErrors.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
                                        Catch
                                        End Try
                                        Me._Exceptions.Add(ex)
                                        retval = Replace(retval, param.FormattedId, "", 1, -1, CompareMethod.Text)
                                    End Try
                                End If


                        End Select
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure outside the per-parameter handlers discards every substitution already
            ' made and returns an empty string.
            Me._Exceptions.Add(ex)
            Return String.Empty
        End Try
        ' Tokens belonging to disabled or unmatched parameters remain in the returned string
        ' unchanged.
        Return retval
    End Function

    ''' <summary>
    ''' Cleans up Open resources, MAPI etc.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs only on the first call with disposing True. The flag is set afterwards in
        ' every case, so later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Finalize()
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Stops the garbage collector from running the finalizer again after explicit disposal.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Routines to obtain and preserve Associated External Account information"

    ''' <summary>
    '''  Retrieves Associated External Account information
    ''' </summary>
    ''' <param name="selection">Source MigrationSelection object</param>
    Private Sub PreserveLinkedAccountIdentity(ByVal selection As DomainObjects.MigrationSelection, targetAccount As DirectoryEntry, ByVal linkedSidBytes As Byte())

        ' Parses the binary SID from offset 0. Malformed bytes throw out of this method into the
        ' caller's handlers.
        Dim linkedSid As SecurityIdentifier = New SecurityIdentifier(linkedSidBytes, 0)

        ' A SELF value names no external account, so nothing is written to the target.
        If linkedSid.IsWellKnown(WellKnownSidType.SelfSid) Then
            StatusEvent(selection, "The source mailbox's msExchMasterAccountSID equates to SELF and will be ignored.", True, 23335, Nothing)
            Return
        End If

        ' The refresh comes before Add, so the new value is appended to the current proxy
        ' addresses rather than to a stale cache.
        targetAccount.RefreshCache()
        targetAccount.Properties(EnumAndConstant.Prop_ProxyAddresses).Add("ntsid:" & linkedSid.Value)
        ' The ntsid entry is committed on its own, so it persists even if the name lookup below
        ' fails.
        targetAccount.CommitChanges()
        StatusEvent(selection, "The source mailbox has an Associated External Account", True, 23331, Nothing)
        StatusEvent(selection, vbTab & "The source mailbox's *linked* SID is: " & linkedSid.Value, True, 23332, Nothing)

        Try
            ' Translate resolves the SID under the current thread identity, which is the
            ' impersonated account when the caller impersonates. An unresolvable SID throws, and
            ' the Catch below gives the same report as the Nothing case.
            Dim linkedNtAccount As NTAccount = CType(linkedSid.Translate(GetType(NTAccount)), NTAccount)

            If Not linkedNtAccount Is Nothing Then
                ' The account name is stored in lower case and committed in a separate step.
                targetAccount.Properties(EnumAndConstant.Prop_ProxyAddresses).Add("ntuser:" & linkedNtAccount.Value.ToLower)
                StatusEvent(selection, vbTab & "The source mailbox's *linked* SID resolves to: " & linkedNtAccount.Value, True, 23333, Nothing)
                targetAccount.CommitChanges()
            Else
                StatusEvent(selection, vbTab & "The source mailbox's *linked* SID could not be resolved to a trustee value (DOMAIN\user).", True, 23334, Nothing)
            End If
        Catch ex As Exception
            StatusEvent(selection, vbTab & "The source mailbox's *linked* SID could not be resolved to a trustee value (DOMAIN\user).", True, 23334, Nothing)
        End Try
    End Sub

    Private Sub PreserveIdentityData(ByVal selection As DomainObjects.MigrationSelection)
        Dim src As DirectoryEntry = selection.SourceRecipient.CurrentDirectoryObject
        Dim targ As DirectoryEntry = selection.TargetRecipient.CurrentDirectoryObject

        ' The source Exchange version determines how the helper reads the SID. A Nothing result
        ' skips the whole source SID section below.
        Dim isEx2003 As Boolean = _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.ex2003

        Dim sourceSid As SecurityIdentifier = _Ex2003Helper.GetSidFromDirectoryEntry(src, isEx2003)

        Dim sourceNTAccount As NTAccount = Nothing

        If _MigrationPackage.MigrationType.SourceExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.ex2003 Then
            Dim linkedSidBytes As Byte() = CommonClasses.LDAP.Common.GetBinaryProp(src, "msExchMasterAccountSID", True)

            ' A zero-length value means there is no master account SID, and the linked-account
            ' step is skipped.
            If linkedSidBytes.Length <> 0 Then
                Try
                    ' When associated external account domain details are configured, the
                    ' linked-account step runs while impersonating that domain's controller
                    ' account; otherwise it runs under the current identity.
                    If Not _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo Is Nothing Then
                        Dim associatedDomainInfo As DomainObjects.ADEnvironment = _MigrationPackage.UISettings.UIMigrationOptions.AssociatedExternalAccountDomainInfo

                        Try
                            ' Using ends the impersonation at End Using, even when the call
                            ' throws.
                            Using impersonator As New ImpersonatedUser(associatedDomainInfo.DomainController.UserName, associatedDomainInfo.DomainController.Domain, associatedDomainInfo.DomainController.Password)
                                PreserveLinkedAccountIdentity(selection, targ, linkedSidBytes)
                            End Using
                        Catch
                            'Impersonation failures are not relevant for the end-user, so they are ignored.

                            PreserveLinkedAccountIdentity(selection, targ, linkedSidBytes)
                        End Try

                        ' Only clears the local reference; the options object is unchanged.
                        associatedDomainInfo = Nothing
                    Else
                        PreserveLinkedAccountIdentity(selection, targ, linkedSidBytes)
                    End If
                Catch ex As Exception
                    StatusEvent(selection, "Unable to convert the msExchMasterAccountSID value from the source mailbox to a SecurityIdentifier object.  There's something wrong with the data. Exception info: " & ex.Message, True, 23335, Nothing)
                End Try
            End If
        End If

        ' The source SID step runs independently of the linked-account step, so both can add
        ' entries to the target.
        If Not sourceSid Is Nothing Then
            Try
                StatusEvent(selection, vbTab & "The source mailbox user's SID is: " & sourceSid.Value, True, 23332, Nothing)

                ' Non-Office 365 targets are written directly in the directory. Office 365 targets
                ' are updated through the mailbox update call with the full address list.
                If MigrationPackage.MigrationType.TargetExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.o365 Then
                    If _MigrationPackage.MigrationType.IntraOrgMigration Then
                        ' For intra-org migrations, the SID is also saved as "NTSID" in a file
                        ' beside the package, with the extension changed; for example, "job.xml"
                        ' becomes "job.dat". The order is load, set, then write.
                        Using prp As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                            prp.GetDatafromFile(False)
                            prp.SetProp("NTSID", sourceSid.Value)
                            prp.WriteDataToFIle()
                        End Using
                    End If

                    targ.RefreshCache()
                    targ.Properties(EnumAndConstant.Prop_ProxyAddresses).Add("NTSID:" & sourceSid.Value)
                    ' The NTSID entry is committed before the name is resolved, so it persists
                    ' even if translation fails.
                    targ.CommitChanges()
                    Try
                        sourceNTAccount = CType(sourceSid.Translate(GetType(NTAccount)), NTAccount)
                        If Not sourceNTAccount Is Nothing AndAlso Not sourceNTAccount.Equals(String.Empty) Then
                            StatusEvent(selection, "The source mailbox's SID resolves to: " & sourceNTAccount.Value, True, 23333, Nothing)
                            targ.Properties(EnumAndConstant.Prop_ProxyAddresses).Add("NTUSER:" & sourceNTAccount.Value.ToLower)
                            targ.CommitChanges()
                        Else
                            StatusEvent(selection, vbTab & "The source mailbox's SID could not be resolved to a trustee value (DOMAIN\user).  This can potentially cause issues with folder delegate restoration.", True, 23334, Nothing)
                        End If

                    Catch nt As Exception
                        StatusEvent(selection, vbTab & "The source mailbox's SID could not be resolved to a trustee value (DOMAIN\user).  This can potentially cause issues with folder delegate restoration.", True, 23334, Nothing)
                    End Try
                Else
                    Dim ntSidData As String = sourceSid.Value
                    Dim ntUserData As String = ""
                    Try
                        ' If translation fails, ntUserData stays empty and no NTUSER entry is
                        ' added below.
                        ntUserData = sourceSid.Translate(GetType(NTAccount)).Value
                        If Not System.String.IsNullOrEmpty(ntUserData) Then
                            StatusEvent(selection, "The source mailbox's SID resolves to: " & ntUserData, True, 23333, Nothing)
                        Else
                            StatusEvent(selection, vbTab & "The source mailbox's SID could not be resolved to a trustee value (DOMAIN\user).  This can potentially cause issues with folder delegate restoration.", True, 23334, Nothing)
                        End If
                    Catch ex As Exception
                        StatusEvent(selection, vbTab & "The source mailbox's SID could not be resolved to a trustee value (DOMAIN\user).  This can potentially cause issues with folder delegate restoration.", True, 23334, Nothing)

                    End Try
                    Dim to365Acct As MSOL.Office365Mailbox = CType(selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), MSOL.Office365Mailbox)
                    Dim EmailList As List(Of String)
                    ' Prefers the proxy list cached by an earlier successful update and otherwise
                    ' copies the mailbox's EmailAddresses. Both are copied into a new list, so
                    ' adding to it leaves the stored list untouched until the update succeeds.
                    If selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserMailboxProxys") Then
                        EmailList = New List(Of String)(CType(selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys"), List(Of String)))
                    Else
                        EmailList = New List(Of String)(to365Acct.EmailAddresses)
                    End If
                    'Creating new proxy address entry
                    EmailList.Add("NTSID:" & ntSidData)
                    If Not System.String.IsNullOrEmpty(ntUserData) Then
                        EmailList.Add("NTUSER:" & ntUserData)
                    End If

                    Dim clsUser As MSOL.MsolUser = CType(selection.TargetRecipient.AdditionalProperties("MsolUserData"), MSOL.MsolUser)
                    Dim updates As New Dictionary(Of String, Object)
                    ' The update replaces EmailAddresses with the entire list, so the list must
                    ' contain the existing addresses as well as the new entries.
                    updates.Add("EmailAddresses", EmailList.ToArray)
                    Try
                        ' On success, both the returned mailbox data and the new list are cached,
                        ' so later calls build on them. On failure, neither cached value changes
                        ' and only an error event is raised.
                        selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData") = Ellerix365Proxy.SetMailbox(_MigrationPackage.TargetOffice365Info.Office365UserName, _MigrationPackage.TargetOffice365Info.Office365Password, clsUser.ID, updates)
                        selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys") = EmailList
                    Catch ex As Exception
                        ErrorEvent(selection, "Failed to update target object with source NTSID/NTUSER values used for Delegate resolution. ", ex, False)
                    End Try

                End If

            Catch ex As Exception
                ' Any failure in this section is reported without stopping the migration of the
                ' selection.
                ErrorEvent(selection, "Failed to preserve source NTSID/NTUSER values used for Delegate resolution. ", ex, False)
            End Try

        End If

    End Sub

#End Region

End Class
