' Restores mailbox details on the migration target: extension attributes chosen by the
' RestoreExistingTargetExtensionAttributes setting, mailbox access rights, the alias, the old
' legacyExchangeDN as an X500 address, address book hiding and email addresses. Each Do method
' takes a MigrationSelection holding the source and target directory entries and reports through
' StatusEvent, WarningEvent and ErrorEvent; DoADCProps instead rethrows SetProp failures to its
' caller. The rights restore writes accepted rights into a count-prefixed binary cache handed to
' _MapiClass. For Microsoft 365 targets it also adds a HASDELEG marker proxy address to the
' target. The target's AdditionalProperties keys MsolUserMailboxData, MsolUserMailboxProxys and
' MsolUserData are shared between these steps.
Imports System.DirectoryServices
Imports Ellerix.Exchange2003
Imports System.Text.RegularExpressions
Imports System.Text
Imports Ellerix.TORRADORCommon
Imports Ellerix.CommonClasses.Exchange.Migration
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.MSOL
Imports System.IO

Partial Public Class Migration
    Implements IDisposable



#Region "office 365 related"

#Region "Extension Attribute Restore"

    ''' <summary>
    ''' The GlobalLinkAttribute parameter hides the field of the same name. Any failure outside a
    ''' single attribute ends the loop and is reported as an error.
    ''' </summary>
    Private Sub DoRestoreExistingExtensionAttributes(Selection As MigrationSelection, GlobalLinkAttribute As String)

        ' The setting is a comma-separated list of attribute numbers; when it is unset or empty
        ' the whole method does nothing and logs nothing.
        Dim ExtensionAttributesToRestore As String = CType(HelperClass.ObtainAppSetting("RestoreExistingTargetExtensionAttributes", HelperClass.AppSettingType.NotConfigured, "Control", False, ""), String)


        If Not String.IsNullOrEmpty(ExtensionAttributesToRestore) Then

            StatusEvent(Selection, "Beginning restoration of target's Extension Attributes:", False, 3890, Nothing)
            ' Source and target values are logged before any change so the log holds a
            ' before-and-after picture of the target.
            StatusEvent(Selection, "Source's current Extension Attributes prior to updates are as follows:" & GetExtAttsAsString(Selection.SourceRecipient.CurrentDirectoryObject), False, 3891, Nothing)
            StatusEvent(Selection, "Target's current Extension Attributes prior to updates are as follows:" & GetExtAttsAsString(Selection.TargetRecipient.CurrentDirectoryObject), False, 3892, Nothing)

            Try

                ' Empty entries are dropped, so "1,5,,15" yields "1", "5" and "15".
                Dim ExtensionAttributesToRestoreAsArray As String() = ExtensionAttributesToRestore.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                For Each ExtensionAttributeNumber As String In ExtensionAttributesToRestoreAsArray

                    ' The attribute named by GlobalLinkAttribute is skipped and left as it is
                    ' here; the match is case-insensitive, so "ExtensionAttribute5" skips entry
                    ' "5".
                    If Not String.IsNullOrEmpty(GlobalLinkAttribute) AndAlso GlobalLinkAttribute.Equals("extensionAttribute" & ExtensionAttributeNumber, StringComparison.OrdinalIgnoreCase) Then
                        StatusEvent(Selection, "The source and target AD objects are Linked by a Connection Agreement on attribute " & GlobalLinkAttribute & ".  This attribute will be set to the source objects link value in order to maintain that link.", False, 3893, Nothing)
                        Continue For
                    End If

                    ' Only the exact strings "1" to "15" are acted on; values such as " 5" or "16"
                    ' match no case and are ignored without any message.
                    Select Case ExtensionAttributeNumber
                        Case "1",
                                "2",
                                "3",
                                "4",
                                "5",
                                "6",
                                "7",
                                "8",
                                "9",
                                "10",
                                "11",
                                "12",
                                "13",
                                "14",
                                "15"
                            Try
                                ' TargetExtensionAttributes is indexed from zero, so entry "5"
                                ' reads element 4. Each attribute is committed on its own so one
                                ' failure does not block the rest.
                                Selection.TargetRecipient.CurrentDirectoryObject.Properties("extensionAttribute" & ExtensionAttributeNumber).Value = Selection.TargetRecipient.TargetExtensionAttributes(Integer.Parse(ExtensionAttributeNumber) - 1)
                                Selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()

                            Catch ex As Exception
                                ' On a failed write the cache is reloaded so the rejected value is
                                ' not sent again with the next attribute's commit.
                                Selection.TargetRecipient.CurrentDirectoryObject.RefreshCache()
                            End Try
                    End Select

                Next

            Catch ex As Exception
                ' Reached only for failures outside the per-attribute Try; any remaining numbers
                ' in the list are then not processed.
                ErrorEvent(Selection, "Failed to restore target's Extension Attributes. ", ex, False)
            End Try

            ' The after-update listing is logged even when the loop ended with an error.
            StatusEvent(Selection, "Target's Extension Attributes after updates are as follows:" & GetExtAttsAsString(Selection.TargetRecipient.CurrentDirectoryObject), False, 3893, Nothing)

        End If

    End Sub

    ''' <summary>
    ''' Builds one line per extension attribute 1 to 15 for the log, showing a missing value as
    ''' empty text.
    ''' </summary>
    Private Function GetExtAttsAsString(DE As DirectoryEntry) As String

        Dim SB As New StringBuilder

        For i As Integer = 1 To 15

            Dim ExtAttsString As Object = GetProp(DE, "ExtensionAttribute" & i.ToString, True)


            If ExtAttsString Is Nothing Then
                ExtAttsString = ""
            End If


            ' The newline is appended before each entry, so the result starts with a line break
            ' that separates it from the caller's prefix text.
            SB.AppendLine().Append("ExtensionAttribute" & i.ToString & ": " & ExtAttsString)

        Next

        Return SB.ToString

    End Function

#End Region

    ''' <summary>
    ''' Applies rigths
    ''' </summary>
    ''' <param name="Selection"></param>
    ''' <param name="ObjRights"></param>
    ''' <remarks></remarks>
    Private Sub DoRestoreOtherMailboxRigthsOnTarget(ByVal Selection As MigrationSelection,
                                                   ByVal ObjRights As Exchange2003.RightsMigration)

        ' With no source rights there is nothing to apply and no cache is written to _MapiClass.
        If (ObjRights Is Nothing OrElse ObjRights.SourceRights Is Nothing OrElse ObjRights.SourceRights.Count = 0) Then
            Exit Sub
        End If

        ' Runs before any right is written to the target.
        DoObjectAgeTestFromRightsAssignment(Selection)


        StatusEvent(Selection, "Attempting to apply Active Directory mailbox access permissions", True, 431, Nothing)


        Dim IsEx2007TargetVersion As Boolean = False

        ' Matches version names ending in 2007, 2010, 2013, 2016 or 2019. For those targets
        ' nothing is written to the directory here; the right is only cached and reported as
        ' completed.
        If Regex.IsMatch(MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$|2007$") Then
            IsEx2007TargetVersion = True
        End If

        ' Cache layout: an Int32 count placeholder (0 for now), then per right the Trustee,
        ' AccessMask, AccessDenied and InheritanceTypeForEx2007, in that order. Whatever reads the
        ' cache must use the same order.
        Dim aceCacheWriter As System.IO.BinaryWriter = New BinaryWriter(New System.IO.MemoryStream)
        aceCacheWriter.Write(0)

        Dim intWriteCount As Integer = 0


        For i As Integer = 0 To ObjRights.SourceRights.Count - 1

            Dim objSourceEmbeddedACE As MailboxAccessControlEntry = ObjRights.SourceRights(i)

            If Not objSourceEmbeddedACE Is Nothing Then

                ' Entries whose AccessMask is "65541" are neither cached nor applied and are left
                ' out of the count.
                If (objSourceEmbeddedACE.AccessMask <> "65541") Then

                    ' Every other right is cached, whatever the target version, before any attempt
                    ' to apply it.
                    aceCacheWriter.Write(objSourceEmbeddedACE.Trustee)
                    aceCacheWriter.Write(objSourceEmbeddedACE.AccessMask)
                    aceCacheWriter.Write(objSourceEmbeddedACE.AccessDenied)
                    aceCacheWriter.Write(objSourceEmbeddedACE.InheritanceTypeForEx2007)
                    intWriteCount = intWriteCount + 1

                    ' Non-365 targets try to apply the right now; Microsoft 365 targets only get
                    ' the cached copy.
                    If MigrationPackage.MigrationType.TargetExchangeVersion <> MigrationType.ExchangeVersion.Microsoft365 Then

                        StatusEvent(Selection, "Attempting to add the following user " & objSourceEmbeddedACE.Trustee & " with mailbox access permission " & objSourceEmbeddedACE.AccessMask & " to the target mailbox", True, 432, Nothing)

                        Dim strErrorVariable As String = String.Empty

                        Try

                            If Not IsEx2007TargetVersion Then

                                ' A trustee that was not resolved on the source is reported as a
                                ' warning instead of being applied.
                                If objSourceEmbeddedACE.IsResolved Then
                                    _Ex2003Helper.SetMsExchangeSecurityDescriptor(Selection.TargetRecipient.CurrentDirectoryObject,
                                                                                  objSourceEmbeddedACE.Trustee,
                                                                                  objSourceEmbeddedACE.AccessMask,
                                                                                  objSourceEmbeddedACE.AceFlags,
                                                                                  objSourceEmbeddedACE.flags,
                                                                                  objSourceEmbeddedACE.AceType,
                                                                                  objSourceEmbeddedACE.ACEObjectTyoe,
                                                                                  strErrorVariable)
                                Else
                                    strErrorVariable = "Failed to add the following user " & objSourceEmbeddedACE.Trustee & " with mailbox access permission " & objSourceEmbeddedACE.AccessMask & " to the target mailbox as it's object class could not be resolved on the source."
                                End If

                            End If

                        Catch ex As System.Exception


                            ' The exception's own message is dropped; only this generic text
                            ' reaches the warning.
                            strErrorVariable = "Failed to add the following user " & objSourceEmbeddedACE.Trustee & " with mailbox access permission " & objSourceEmbeddedACE.AccessMask & " to the target mailbox"

                        End Try

                        ' An empty error string counts as success. That includes the
                        ' 2007-and-later path, which sets nothing.
                        If strErrorVariable <> String.Empty Then

                            WarningEvent("Could not add the following user " & objSourceEmbeddedACE.Trustee & " with mailbox access permission " & objSourceEmbeddedACE.AccessMask & " to the target mailbox. Error code: " & strErrorVariable, 433)

                        Else

                            StatusEvent(Selection, "Completed adding user " & objSourceEmbeddedACE.Trustee & " with mailbox access permission " & objSourceEmbeddedACE.AccessMask & " to the target mailbox with AceFlags " & objSourceEmbeddedACE.AceFlags & ".", True, 432, Nothing)
                        End If
                    Else
                        'Migration to MOS, the MAPI should not be done 
                        StatusEvent(Selection, "Cached the following user '" & objSourceEmbeddedACE.Trustee & "' with mailbox access permissions of '" & objSourceEmbeddedACE.AccessMask & "'.  The cached value will be restored by the Delegate Resolver, if possible.", True, 4433, Nothing)

                    End If
                End If
            End If
        Next


        'Write the length prop into the datastream.
        aceCacheWriter.Seek(0, SeekOrigin.Begin)
        ' Overwrites the placeholder at position 0 with the real count. For example, three rights
        ' with one of mask "65541" give a count of 2. Both values are Int32, so the entries after
        ' them do not shift.
        aceCacheWriter.Write(intWriteCount)

        ' Without a MAPI class the cache is dropped and only a warning is raised; the rest of the
        ' method still runs.
        If Not _MapiClass Is Nothing Then
            _MapiClass.SetTargetMailboxFullAccessPermissionsCache(CType(aceCacheWriter.BaseStream, MemoryStream).ToArray)
        Else
            WarningEvent(Selection, "Could not save the SendAs permissions to the target mailbox for further processing as the option to not do MAPI data was enabled for this batch.", 344343)
        End If

        'Now write them to o365
        If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Microsoft365 Then

            ' For 365 targets this assumes MsolUserMailboxData was stored earlier in
            ' AdditionalProperties.
            Dim MsolUserMailboxData As Office365Mailbox = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)

            Dim MsolUserMailboxProxys As List(Of String)
            ' A proxy list stored by an earlier call is used first, so markers added earlier are
            ' seen and not added twice.
            If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserMailboxProxys") Then
                MsolUserMailboxProxys = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys"), List(Of String))
            Else
                MsolUserMailboxProxys = MsolUserMailboxData.EmailAddresses
            End If

            ' The marker is "HASDELEG:TRUE@" plus the source object's NativeGuid; if the target
            ' already has it, no update is made.
            If Not MsolUserMailboxProxys.Contains("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid) Then

                ' In coexistence the marker goes on the on-premises coexistence object's
                ' proxyAddresses instead of being sent to the cloud mailbox directly.
                If MigrationPackage.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.CoExistance Then

                    If Not Selection.TargetRecipient.CurrentCoexistanceObject Is Nothing Then

                        Try

                            Dim proxyAddresses As String() = GetProxyAddressesFromDirEntry(Selection.TargetRecipient.CurrentCoexistanceObject, False)

                            If proxyAddresses IsNot Nothing Then

                                For Each proxyAddress As String In proxyAddresses

                                    ' A substring match anywhere in an existing proxy address
                                    ' counts as already present, and the method returns at once.
                                    If proxyAddress.Contains("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid) Then

                                        Exit Sub
                                    End If

                                Next

                            End If

                            ' The local list and AdditionalProperties are updated only after
                            ' CommitChanges succeeds.
                            Selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                            Selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()
                            MsolUserMailboxProxys.Add("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                            Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys") = MsolUserMailboxProxys

                        Catch ex As Exception
                            ErrorEvent(Selection, "Failed to update target object for Delegate resolution. ", ex, False)
                        End Try

                    Else

                        ' Without a coexistence object the marker cannot be written, so the method
                        ' warns and returns.
                        WarningEvent(Selection, "Failed to update target object for Delegate resolution.", 443343)
                        Exit Sub

                    End If

                Else
                    ' The marker is added to the local list before the service call, and that list
                    ' becomes the full address set sent below.
                    MsolUserMailboxProxys.Add("HASDELEG:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)

                    Dim MsolUserData As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)

                    Dim MailBoxProperties As New Dictionary(Of String, Object)
                    ' EmailAddresses is sent as the whole existing set plus the marker, not just
                    ' the new value.
                    MailBoxProperties.Add("EmailAddresses", MsolUserMailboxProxys.ToArray)

                    Try
                        ' The mailbox returned by SetMailbox replaces the stored mailbox data. The
                        ' proxy list is stored only if the call succeeds.
                        Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData") =
                            Ellerix365Proxy.SetMailbox(_MigrationPackage.TargetOffice365Info.Office365UserName, _MigrationPackage.TargetOffice365Info.Office365Password, MsolUserData.ID, MailBoxProperties)
                        Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys") = MsolUserMailboxProxys


                    Catch ex As Exception
                        ErrorEvent(Selection, "Failed to update target object for Delegate resolution. ", ex, False)
                    End Try


                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts "ADCNOREP:" in front of the entry's description. Each call adds the prefix again:
    ''' "Sales" becomes "ADCNOREP:Sales", and a second call gives "ADCNOREP:ADCNOREP:Sales".
    ''' </summary>
    Private Sub DoADCProps(ByVal selectedEntry As DirectoryEntry)


        Dim Prefix As String = "ADCNOREP:"


        Dim curDescription As String = String.Empty
        Try
            ' A missing description makes ToString fail. That error is swallowed, leaving the
            ' description as just the prefix.
            curDescription = GetProp(selectedEntry, "description", True).ToString
        Catch
        End Try
        Try
            curDescription = Prefix + curDescription
            SetProp(selectedEntry, "description", curDescription, True)
        Catch ex As System.Exception
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' Picks the target alias in this order: the preserved target nickname from the package's .dat
    ''' file (when enabled), then the source uid (NT4) or mailNickname, then the cleaned
    ''' sAMAccountName. Dry runs may add a prefix. Any exception returns an empty string and puts
    ''' the message in validationError.
    ''' </summary>
    Private Function GetAlias(Selection As MigrationSelection, Optional ByRef validationError As String = Nothing) As String

        Dim ProposedAlias As String = Nothing

        Try

            If HelperClass.ObtainAppSetting("PreserveTargetAlias", HelperClass.AppSettingType.Boolean, "Control", False, "") = True Then
                ' The summary file sits beside the package file with its extension changed, e.g.
                ' "batch.xml" becomes "batch.dat".
                Using Summary As New FileProps(System.IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    Summary.GetDatafromFile(False)
                    If Summary.HasProp("TargetmailNickname") Then
                        If Summary.GetProp("TargetmailNickname") <> String.Empty Then
                            Dim strTargetmailNickname As String = Summary.GetProp("TargetmailNickname").ToString
                            Dim nicknameValidationError As String = Nothing
                            ' Cleaning errors for the preserved nickname go to a local variable
                            ' and are not passed back to the caller.
                            ProposedAlias = EllerixADHelperClass.CleanMailAlias(strTargetmailNickname, nicknameValidationError)
                        End If

                    End If
                End Using
            End If


            If _MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.NT4 Then
                ' In Visual Basic, comparing Nothing with String.Empty gives True, so this
                ' fallback also runs when no preserved alias was found.
                If ProposedAlias = String.Empty Then
                    ProposedAlias = EllerixADHelperClass.CleanMailAlias(EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "uid", ControlChars.Cr), validationError)
                End If
            Else
                If ProposedAlias = String.Empty Then
                    ProposedAlias = EllerixADHelperClass.CleanMailAlias(EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickname", ControlChars.Cr), validationError)
                End If
            End If


            ' Last fallback when the directory attribute is missing or cleaned to nothing.
            If String.IsNullOrEmpty(ProposedAlias) Then
                ProposedAlias = EllerixADHelperClass.EllerixADHelper.CleanSamAccountName(CType(Selection.SourceRecipient, Ellerix.TORRADORCommon.DomainObjects.Recipient).SamAccountName, validationError, True)
            End If


            If _MigrationPackage.IsDryRunMode AndAlso HelperClass.ObtainAppSetting("DryRunUniqueAlias", HelperClass.AppSettingType.Boolean, "Control", False, "") = True Then
                ' "jsmith" becomes "DR_jsmith", which is cleaned again because the prefix can
                ' change the alias's validity.
                ProposedAlias = "DR_" & ProposedAlias
                ProposedAlias = EllerixADHelperClass.CleanMailAlias(ProposedAlias, validationError)
            End If


        Catch ex As Exception
            validationError = ex.Message
            Return String.Empty
        End Try


        Return ProposedAlias

    End Function

    ''' <summary>
    ''' Writes the target's old legacyExchangeDN as an X500 address only when all of these hold: the
    ''' mailbox is not in one of the three merge states, the preserve option is on, the value is not
    ''' empty, and it differs from Tldn ignoring case.
    ''' </summary>
    Private Sub DoPreserveLegacyExchangeDN(ByVal Selection As MigrationSelection, ByVal Tldn As String)
        If Selection.MailboxMergeState <> EnumAndConstant.MailboxState.MailboxMerge AndAlso
                            Selection.MailboxMergeState <> EnumAndConstant.MailboxState.NoMergeOverwrite AndAlso
                            Selection.MailboxMergeState <> EnumAndConstant.MailboxState.StubAttachMerge AndAlso
                            _MigrationPackage.UISettings.UIMigrationOptions.PreserveExchangeDNonTargetObject AndAlso
                            Not String.IsNullOrEmpty(Selection.TargetRecipient.TargetLegacyExchangeDN) AndAlso
                                    Not String.Equals(Tldn, Selection.TargetRecipient.TargetLegacyExchangeDN, StringComparison.OrdinalIgnoreCase) Then
            WriteX500Address(Selection, Selection.TargetRecipient.TargetLegacyExchangeDN, False)
        End If
    End Sub


    ''' <summary>
    ''' Errors are recorded in _Exceptions and reported, not thrown, so the migration goes on.
    ''' </summary>
    Private Sub DoHideFromAddressBook(ByVal Selection As MigrationSelection)

        Try
            HideFromAddressBook(Selection)

        Catch ex As Exception
            _Exceptions.Add(ex)
            ErrorEvent(Selection, EnumAndConstant.STR_ErrorAttemptingToHideTheTargetMailbox, ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Failures are reported only; unlike DoHideFromAddressBook, they are not added to _Exceptions.
    ''' </summary>
    Private Sub DoX500Address(ByVal Selection As MigrationSelection)

        Try

            WriteX500Address(Selection, "", False)

        Catch ex As Exception
            ErrorEvent(Selection, EnumAndConstant.STR_ErrorAddingX500AddressToTarget, ex, False)
        End Try

    End Sub

#Region "Restore Email Addresses"

    ''' <summary>
    ''' Logs the source addresses, copies them through DoEmailAddresses, then reports either
    ''' failures or the resulting target addresses.
    ''' </summary>
    Private Sub DoEmailAddressMigration(Selection As MigrationSelection, AdditionalAddresses() As String)

        'SOURCE
        ' Copy email address (NT4 or ~~any other~~ = proxyAddresses)
        If _MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.NT4 Then


            ' NT4 sources keep addresses in rfc822Mailbox and otherMailbox; other sources use
            ' proxyAddresses. The logging flag passed below matches the source type.
            If EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "rfc822Mailbox", ControlChars.Cr) <> "" OrElse
                EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "otherMailbox", ControlChars.Cr) <> "" Then
                StatusEvent(Selection, EnumAndConstant.STR_StartingSourceEmailAddressMigrationSourceObjects + ControlChars.CrLf + EmailAddressCollectionToString(Selection.SourceRecipient.CurrentDirectoryObject, True),
                            True, 600, Nothing)
            Else
                StatusEvent(Selection, EnumAndConstant.STR_SourceObjectDoesNotHaveAnyEmailAddressForMigrati,
                            True, 605, Nothing)
            End If

        Else
            If EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, EnumAndConstant.Prop_ProxyAddresses, ControlChars.Cr) <> "" Then
                StatusEvent(Selection, EnumAndConstant.STR_StartingSourceEmailAddressMigrationSourceObjects + ControlChars.CrLf + EmailAddressCollectionToString(Selection.SourceRecipient.CurrentDirectoryObject, False),
                            True, 600, Nothing)
            Else
                StatusEvent(Selection, EnumAndConstant.STR_SourceObjectDoesNotHaveAnyEmailAddressForMigrati,
                            True, 605, Nothing)
            End If

        End If


        ' For Office 365 targets the preserve-primary flag is always True; otherwise it comes from
        ' the UI option.
        Dim EmailAdrr As ArrayList = DoEmailAddresses(Selection, CType(IIf(MigrationPackage.IsOffice365BasedTarget, True, _MigrationPackage.UISettings.UIMigrationOptions.PreserveTargetPrimaryEmailAddress), Boolean), AdditionalAddresses)


        If EmailAdrr IsNot Nothing Then
            ' The returned list holds the addresses that failed; any count above zero gives a
            ' warning. When the list is Nothing, no message is logged.
            If EmailAdrr.Count Then
                WarningEvent(Selection, EmailAdrr.Count.ToString + EnumAndConstant.STR_EmailAddressesFailedToMigrate, 610)
            Else
                If MigrationPackage.IsOffice365BasedTarget = False Then
                    'migrated successfully
                    StatusEvent(Selection, EnumAndConstant.STR_CompletedEmailAddressMigrationTargetObjectsCurre + ControlChars.CrLf + EmailAddressCollectionToString(Selection.TargetRecipient.CurrentDirectoryObject, False),
                                True, 601, Nothing)
                Else
                    'migrated successfully
                    Dim MsolUserMailboxData As Office365Mailbox = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
                    ' For 365 targets the final addresses are read from the stored mailbox data
                    ' instead of the directory entry.
                    StatusEvent(Selection, EnumAndConstant.STR_CompletedEmailAddressMigrationTargetObjectsCurre + ControlChars.CrLf + String.Join(ControlChars.CrLf, MsolUserMailboxData.EmailAddresses.ToArray),
                                True, 601, Nothing)
                End If
            End If
        End If

    End Sub

#End Region 'Restore Email Addresses

#End Region 'office 365 related



End Class
