' Holds the per-mailbox steps of a migration whose target, and sometimes source, is an Office 365
' org. They check that MsolUser objects still exist, set msExchUserCulture, save and restore
' target proxy addresses and the alias, and write or test the global link attribute. State is
' shared in three places: a FileProps ".dat" file beside the migration package, the "MsolUserData"
' and "MsolUserMailboxData" entries in each recipient's AdditionalProperties, and the
' SourceAndTargetAreLinkedByCA field. DoPreserveTargetProxyAdresses must run before
' DoExistingTargetProxyAddressesRestore can find saved addresses.
' DoCollaborationSuiteLinkedObjectTests365 sets the flag that both link-attribute writers read.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.HelperClass
Imports Ellerix.MSOL

Partial Public Class Migration
    Implements IDisposable

#Region "Migration - Functions for OnPrem -->> Office 365"

    ''' <summary>
    ''' Confirms that the source MsolUser can still be fetched with the source Office 365
    ''' credentials. The caller learns the outcome from shouldReturn: on both the skipped path and
    ''' the success path the function returns RunState.Failed with shouldReturn False. Only a failed
    ''' lookup sets shouldReturn True and returns Failed_RollBack.
    ''' </summary>
    Private Function DoOffice365MSOLUserTest_Source(ByVal Selection As MigrationSelection, ByVal OkToSkipPowershell As Boolean, ByRef shouldReturn As Boolean, Optional ByVal ForceCheck As Boolean = False) As RunState
        ' Reset first, because the ByRef flag would otherwise keep whatever value the caller
        ' passed in.
        shouldReturn = False

        'This test is only required if the source is an Office 365 based org
        If MigrationPackage.IsOffice365BasedSource AndAlso Not OkToSkipPowershell Then
            ' The .dat file is the package path with its extension swapped, so every step in this
            ' class that opens it shares the same stored properties.
            Using props As New FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                props.GetDatafromFile(False)
                ' The flag persists in the .dat file, so the lookup runs once per package.
                ' ForceCheck makes it run again even when the flag is set.
                If Not props.HasProp("O365UserTestCompletedOnce_Source") OrElse ForceCheck Then
                    ' Read before the Try so the catch block can still name the UPN. This assumes
                    ' the "MsolUserData" entry was filled in earlier.
                    Dim ourMsolUser As MsolUser = CType(CType(Selection.SourceRecipient, Recipient).AdditionalProperties("MsolUserData"), MsolUser)
                    Try
                        StatusEvent(Selection, "Checking if source Office 365 MsolUser object still exists.", True, 44276, Nothing)
                        ' On success the cached entry is replaced with the freshly fetched object,
                        ' so later steps see current data. If the fetch throws, the old entry
                        ' stays in place.
                        CType(Selection.SourceRecipient, Recipient).AdditionalProperties("MsolUserData") = Ellerix365Proxy.GetMsolUser(MigrationPackage.SourceOffice365Info.Office365UserName, MigrationPackage.SourceOffice365Info.Office365Password, ourMsolUser.UserPrincipalName)
                        StatusEvent(Selection, "Verified source Office 365 MsolUser object still exists.", True, 44276, Nothing)

                        ' The flag is set and written only after the lookup succeeds, so a failed
                        ' run is checked again next time.
                        props.SetProp("O365UserTestCompletedOnce_Source", True)
                        props.WriteDataToFIle()
                    Catch ex As Exception
                        'This probably should never happen as the MsolUser object should've been obtained when looking at the source object.  In case it does, error and warn below.
                        ErrorEvent(Selection, "The source Office 365 MsolUser " & ourMsolUser.UserPrincipalName & " no longer exists or you don't have permissions to connect.", ex, True)
                        ' Both outputs tell the caller to stop this selection and roll back.
                        shouldReturn = True
                        Return RunState.Failed_RollBack
                    End Try
                End If
            End Using
        End If

        ' Reached when the check is not needed, was already done, or succeeded. The value is the
        ' same on all three paths, so shouldReturn is the signal that matters.
        Return RunState.Failed
    End Function

    ''' <summary>
    ''' Mirror of the source check, using the target credentials and the
    ''' "O365UserTestCompletedOnce_Target" flag. As there, only a failed lookup sets shouldReturn
    ''' True and returns Failed_RollBack.
    ''' </summary>
    Private Function DoOffice365MSOLUserTest_Target(ByVal Selection As MigrationSelection, ByVal OkToSkipPowershell As Boolean, ByRef shouldReturn As Boolean, Optional ByVal ForceCheck As Boolean = False) As RunState
        shouldReturn = False

        'This test is only required if the target is an Office 365 based org
        If MigrationPackage.IsOffice365BasedTarget AndAlso Not OkToSkipPowershell Then
            Using props As New FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                props.GetDatafromFile(False)
                If Not props.HasProp("O365UserTestCompletedOnce_Target") OrElse ForceCheck Then
                    ' Captured before the Try so the error message below can name the UPN even
                    ' when the fetch fails.
                    Dim ourMsolUser As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                    Try
                        StatusEvent(Selection, "Checking if target Office 365 MsolUser object still exists.", True, 44276, Nothing)
                        ' Refreshes the cached target MsolUser with the object returned by the
                        ' proxy.
                        Selection.TargetRecipient.AdditionalProperties("MsolUserData") = Ellerix365Proxy.GetMsolUser(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, ourMsolUser.UserPrincipalName)
                        StatusEvent(Selection, "Verified target Office 365 MsolUser object still exists.", True, 44276, Nothing)

                        ' Written only on success, so a failure does not block a later recheck.
                        props.SetProp("O365UserTestCompletedOnce_Target", True)
                        props.WriteDataToFIle()
                    Catch ex As Exception
                        ErrorEvent(Selection, "The target Office 365 MsolUser " & ourMsolUser.UserPrincipalName & " no longer exists or you don't have permissions to connect.", ex, True)
                        shouldReturn = True
                        Return RunState.Failed_RollBack
                    End Try
                End If
            End Using
        End If

        ' Returned for the skipped, already-done and success paths alike; callers rely on
        ' shouldReturn.
        Return RunState.Failed
    End Function

    ''' <summary>
    ''' Copies the msExchUserCulture value from the source to the target object, or applies the batch language setting when the source has none
    ''' </summary>
    ''' <param name="Selection"></param>
    Private Sub DoMigration_SetMsExchUserCulture(ByVal Selection As MigrationSelection)
        ' Runs only when the target Exchange version's text ends in 2007, 2010, 2013, 2016 or
        ' 2019. For example, a value ending in "2013" matches, while one ending in "2003" skips
        ' the whole method.
        If Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString(), "201[0369]$|2007$") Then
            ' Multi-valued results are joined with ";" into one string. An empty result sends
            ' control to the batch-language branch.
            Dim userCulture As String = GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchUserCulture", ";")
            If Not String.IsNullOrEmpty(userCulture) Then
                ' The registry override is checked only when the source actually has a value, so
                ' the batch-language path below ignores it.
                If CBool(ObtainAppSetting("DoNotCopyMsExchUserCulture", AppSettingType.Control_Setting, "Control", False, "")) Then
                    StatusEvent(Selection, "Source user has the following value for msExchUserCulture: '" & userCulture & "'.  This value is NOT being copied do to the override 'DoNotCopyMsExchUserCulture' in the registry.", True, 200, Nothing)
                    Return
                End If

                ' Read only so the log can report whether an existing target value is being
                ' overwritten.
                Dim targetCulture As String = GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchUserCulture", ";")
                If Not String.IsNullOrEmpty(targetCulture) Then
                    StatusEvent(Selection, "Target user has an existing value for msExchUserCulture: '" & targetCulture & "'.  This value will be overwritten with the source's value of: " & userCulture, True, 200, Nothing)
                Else
                    StatusEvent(Selection, "Copying source user's msExchUserCulture value: " & userCulture, True, 200, Nothing)
                End If

                Try
                    ' A write failure is logged as a warning and does not stop the migration.
                    Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchUserCulture", userCulture, True)
                    StatusEvent(Selection, "Target object's msExchUserCulture set to: " & userCulture, True, 200, Nothing)
                Catch ex As Exception
                    WarningEvent("Unable to set the msExchUserCulture value on the target object.  ERROR: " & ex.Message, 200)
                End Try
            Else
                ' From here the source has no culture. The target gets the batch language only if
                ' the batch enables it, possibly refined by the mapping file.
                StatusEvent(Selection, "Source object does not have a value defined for msExchUserCulture.", True, 200, Nothing)
                If _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ExchApplyLanguageToBatch Then
                    ' Seeded with the batch default, so a mapping file with no matching line, or
                    ' one that cannot be read, still leaves a usable value.
                    userCulture = _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.ExchSelectedBatchLanguage
                    ' Each line is tried in file order. The first line whose criteria match a
                    ' source attribute value wins.
                    If _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.Exch2013UseLanguageMappingFile Then
                        StatusEvent(Selection, "Batch setting defined to apply msExchUserCulture based on a language mapping file.  Looking for matching criteria in mapping file: " & _MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.Exch2013LanguageMappingFile, True, 200, Nothing)
                        Try
                            ' Reads the whole file at once. A missing or unreadable file goes to
                            ' the outer catch, which keeps the batch default.
                            For Each mappingLine As String In File.ReadAllLines(_MigrationPackage.UISettings.UITargetProperties.ExchangeSettings.GeneralSettings.Exch2013LanguageMappingFile)
                                ' Mapping lines take the form "language;attribute:pattern" or
                                ' "language;MailboxID=pattern", for example
                                ' "fr-FR;department:sales*". A line with no ';' is skipped like
                                ' other malformed lines.
                                If mappingLine.IndexOf(";"c) < 0 Then
                                    Continue For
                                End If
                                ' Everything before the first ";" is the culture to apply. For
                                ' "fr-FR;department:sales*" this gives "fr-FR".
                                Dim language As String = mappingLine.Substring(0, mappingLine.IndexOf(";"c))
                                ' Everything after the first ";" is the rule, here
                                ' "department:sales*".
                                Dim attributeName As String = mappingLine.Substring(mappingLine.IndexOf(";") + 1)
                                Dim criteria As String = ""
                                ' A MailboxID rule always tests the "mail" attribute.
                                ' "MailboxID=*sales*" gives criteria "*sales*" tested against
                                ' mail.
                                If attributeName.StartsWith("MailboxID=", StringComparison.OrdinalIgnoreCase) Then
                                    ' The split limit of 2 keeps any later "=" inside the pattern.
                                    ' The pattern is lower-cased so it can be compared with
                                    ' lower-cased attribute text.
                                    criteria = attributeName.Split("=".ToCharArray(), 2)(1).ToLower()
                                    attributeName = "mail"
                                ElseIf attributeName.Contains(":") Then
                                    ' Limit 2 keeps colons inside the pattern. "department:sales*"
                                    ' gives criteria "sales*".
                                    criteria = attributeName.Split(":".ToCharArray(), 2)(1).ToLower()
                                    ' Keeps only the text before the first colon as the attribute
                                    ' name, here "department".
                                    attributeName = attributeName.Split(":"c)(0)
                                Else
                                    ' A rule with neither "MailboxID=" nor ":" is skipped.
                                    Continue For
                                End If

                                ' An empty pattern, such as "fr-FR;department:", never matches and
                                ' the line is ignored.
                                If Not String.IsNullOrEmpty(criteria) Then
                                    ' The attribute may come back as a single string, an array for
                                    ' multi-valued attributes, or Nothing or another type. The
                                    ' branches below handle each shape.
                                    Dim attributeValue As Object = GetProp(Selection.SourceRecipient.CurrentDirectoryObject, attributeName, False)
                                    Try
                                        ' Matching uses the VB Like operator, so "*", "?" and
                                        ' "[...]" in the pattern act as wildcards. For example,
                                        ' "sales-emea" Like "sales*" is True.
                                        If TypeOf attributeValue Is String Then
                                            If attributeValue.ToString().ToLower() Like criteria Then
                                                StatusEvent(Selection, "Source object matched (" & attributeValue.ToString().ToLower() & ") in language mapping file to the following line: " & mappingLine, True, 200, Nothing)
                                                userCulture = language
                                                Exit For
                                            End If
                                        ElseIf TypeOf attributeValue Is Array Then
                                            ' Tracks an inner match so the outer loop over mapping
                                            ' lines can also stop.
                                            Dim matched As Boolean = False
                                            ' Each value of a multi-valued attribute is tested,
                                            ' and the first matching value decides the language.
                                            For Each item As Object In CType(attributeValue, IEnumerable)
                                                If TypeOf item Is String AndAlso item.ToLower() Like criteria Then
                                                    StatusEvent(Selection, "Source object matched (" & item.ToString().ToLower() & ") in language mapping file to the following line: " & mappingLine, True, 200, Nothing)
                                                    userCulture = language
                                                    matched = True
                                                    Exit For
                                                End If
                                                ' Second test for the same item, for non-string
                                                ' elements, compared through their ToString text.
                                                If Not TypeOf item Is Array AndAlso item.ToString() Like criteria Then
                                                    StatusEvent(Selection, "Source object matched (" & attributeValue.ToString().ToLower() & ") in language mapping file to the following line: " & mappingLine, True, 200, Nothing)
                                                    userCulture = language
                                                    matched = True
                                                    Exit For
                                                End If
                                            Next
                                            ' Leaves the mapping-file loop once any element has
                                            ' matched, so later lines cannot override the result.
                                            If matched Then
                                                Exit For
                                            End If
                                        ElseIf attributeValue IsNot Nothing AndAlso Not TypeOf attributeValue Is Array AndAlso attributeValue.ToString().ToLower() Like criteria Then
                                            StatusEvent(Selection, "Source object matched (" & attributeValue.ToString().ToLower() & ") in language mapping file to the following line: " & mappingLine, True, 200, Nothing)
                                            userCulture = language
                                            Exit For
                                        End If
                                    Catch matchEx As Exception
                                        ' Any error while matching ends the scan, and the culture
                                        ' chosen so far is kept, which is the batch default unless
                                        ' an earlier line matched.
                                        WarningEvent("Failed to match AD attribute (" & attributeValue.ToString() & ") to the criteria defined in the mapping file (" & criteria & ").  ERROR: " & matchEx.Message, 200)
                                        Exit For
                                    End Try
                                End If
                            Next
                            ' Reports the chosen value, whether it came from a matched line or the
                            ' batch default.
                            StatusEvent(Selection, "Target object's msExchUserCulture will be set to: " & userCulture, True, 200, Nothing)
                        Catch readEx As Exception
                            ' A read failure is reported and the seeded batch value from above is
                            ' kept.
                            WarningEvent("Failed to read the language mapping file.  ERROR: " & readEx.Message, 200)
                            WarningEvent("Reverting to batch default value of: " & userCulture, 200)
                        End Try
                    Else
                        StatusEvent(Selection, "Batch setting defined to apply the following value on msExchUserCulture to all mailboxes in this batch: " & userCulture, True, 200, Nothing)
                    End If

                    ' Reached from both the mapping-file path and the plain batch-language path,
                    ' so both write through the same code.
                    Try
                        Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchUserCulture", userCulture, True)
                        StatusEvent(Selection, "Target object's msExchUserCulture set to: " & userCulture, True, 200, Nothing)
                    Catch setEx As Exception
                        WarningEvent("Unable to set the msExchUserCulture value on the target object.  ERROR: " & setEx.Message, 200)
                    End Try
                Else
                    ' With no source value and no batch language, the target attribute is left
                    ' untouched.
                    StatusEvent(Selection, "No setting was configured in the migration batch to set the msExchUserCulture value.", True, 200, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Attempt to ensure that the target proxyAddresses attribute is restored to each mailbox if that option is enabled
    ''' </summary>
    ''' <param name="Selection"></param>
    ''' <param name="AdditionalAddresses"></param>
    ''' <remarks></remarks>
    Private Sub DoExistingTargetProxyAddressesRestore(ByVal Selection As MigrationSelection, ByVal AdditionalAddresses As List(Of String))

        'No need to run this if MDT skipped creating the target mailbox as it won't have replaced any addresses.
        If Not _MigrationPackage.IsDryRunMode AndAlso Not _MigrationPackage.MigrationType.IntraOrgMigration AndAlso Selection.MailboxMergeState <> MailboxState.JustMailUserCreated AndAlso Selection.MailboxMergeState <> MailboxState.Recreated AndAlso Selection.MailboxMergeState <> MailboxState.JustMailboxCreated Then
            ' The restore happens only when the registry setting is enabled; otherwise the
            ' caller's list is unchanged.
            If CBool(ObtainAppSetting("RestoreExistingTargetProxyAddresses", AppSettingType.Control_Setting, "Control", False, "")) Then
                StatusEvent(Selection, "Checking for any existing target proxy addresses captured prior to mailbox creation based on the registry setting RestoreExistingTargetProxyAddresses being enabled.", True, 7234, Nothing)

                ' Stays empty when nothing was saved, which leads to the "skipped" messages below.
                Dim ProxyAddresses As String = String.Empty
                ' The same .dat file that DoPreserveTargetProxyAdresses wrote to.
                Using props As New FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    props.GetDatafromFile(False)
                    If props.HasProp("TargetProxyAddresses") Then
                        'The addresses are saved in the .dat file with a carriage return (vbCr) as a delimiter
                        ProxyAddresses = CStr(props.GetProp("TargetProxyAddresses"))

                        ' The saved value is joined with vbCr by DoPreserveTargetProxyAdresses. A
                        ' stored value with no vbCr is a single address; an empty value is treated
                        ' here as nothing captured.
                        If Not String.IsNullOrEmpty(ProxyAddresses) Then
                            StatusEvent(Selection, "Existing target proxy addresses captured prior to mailbox creation will be merged with other addresses, the addresses captured were: " & ProxyAddresses.Replace(vbCr, " -- "), True, 7235, Nothing)
                            ' A value with no vbCr yields one element. Empty pieces, such as those
                            ' from consecutive separators, are dropped on the next line.
                            For Each ProxyAddress As String In ProxyAddresses.Split(vbCr)
                                If Not ProxyAddress = String.Empty Then
                                    'Ensure none of the Ellerix custom address types get copied over.
                                    If Not ProxyAddress.Contains("HASDELEG") AndAlso Not ProxyAddress.Contains("NTUSER:") AndAlso Not ProxyAddress.Contains("NTSID:") AndAlso Not ProxyAddress.Contains("HASSOBD:") AndAlso Not ProxyAddress.Contains("ALTRECIP:") Then
                                        ' The caller's list is changed in place, so the addresses
                                        ' reach whatever the caller builds from it. Trim removes
                                        ' surrounding whitespace, such as a stray line feed left
                                        ' after splitting on vbCr.
                                        AdditionalAddresses.Add(ProxyAddress.Trim)
                                    Else
                                        StatusEvent(Selection, "Existing target proxy addresses captured prior to mailbox creation " & ProxyAddress & " will not be merged with others addresses as its a Ellerix custom address type. ", True, 7235, Nothing)
                                    End If
                                End If
                            Next
                        Else
                            ' The property exists in the .dat file but holds an empty string.
                            StatusEvent(Selection, "No valid target proxy addresses were captured prior to mailbox creation, therefore, this option will be skipped.", True, 7236, Nothing)
                        End If
                    Else
                        StatusEvent(Selection, "No existing target proxy addresses were captured prior to mailbox creation, therefore, this option will be skipped.", True, 7236, Nothing)
                    End If
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Convert the current LDAP display name of the attribute to the Office 365 equivelant.  E.G. extensionAttribute15 -->> CustomAttribute15
    ''' </summary>
    ''' <param name="LinkAttribute">LDAP attribute that contains the link attribute</param>
    ''' <returns>The corresponding CustomAttribute for the Office 365 user</returns>
    ''' <remarks></remarks>
    Private Function ConvertCustomAttributeForO365(ByVal LinkAttribute As String) As String
        ' Only the fifteen names shown are mapped, each to the CustomAttribute with the same
        ' number. For example, "extensionAttribute7" gives "CustomAttribute7".
        Select Case LinkAttribute
            Case "extensionAttribute1" : Return "CustomAttribute1"
            Case "extensionAttribute2" : Return "CustomAttribute2"
            Case "extensionAttribute3" : Return "CustomAttribute3"
            Case "extensionAttribute4" : Return "CustomAttribute4"
            Case "extensionAttribute5" : Return "CustomAttribute5"
            Case "extensionAttribute6" : Return "CustomAttribute6"
            Case "extensionAttribute7" : Return "CustomAttribute7"
            Case "extensionAttribute8" : Return "CustomAttribute8"
            Case "extensionAttribute9" : Return "CustomAttribute9"
            Case "extensionAttribute10" : Return "CustomAttribute10"
            Case "extensionAttribute11" : Return "CustomAttribute11"
            Case "extensionAttribute12" : Return "CustomAttribute12"
            Case "extensionAttribute13" : Return "CustomAttribute13"
            Case "extensionAttribute14" : Return "CustomAttribute14"
            Case "extensionAttribute15" : Return "CustomAttribute15"
            ' Any other name, such as "extensionAttribute16", yields an empty string.
            Case Else : Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Writes to the target object unless they are linked by a Collaboration Suite connection agreement, in which case it relies on the LDS write-back to handle that.
    ''' </summary>
    ''' <param name="Selection"></param>
    ''' <remarks></remarks>
    Private Sub DoLinkMailboxesOnGlobalAttribute365(ByVal Selection As MigrationSelection)

        'Need to determine if the DontInstallLinkAttributeOnNonMatchMailboxes master setting is turned off as if it's on, then we skip writing the GUID of the source to the target object.
        If ObtainAppSetting("DontInstallLinkAttributeOnNonMatchMailboxes", AppSettingType.Control_Setting, "Control", False, "") = False Then

            ' SourceAndTargetAreLinkedByCA is set by DoCollaborationSuiteLinkedObjectTests365, so
            ' that test must run first for this check to reflect the current selection.
            If Not SourceAndTargetAreLinkedByCA Then
                ' Without a configured link attribute there is nothing to write.
                If Not String.IsNullOrEmpty(GlobalLinkAttribute) Then
                    ' Dry runs never write to the target.
                    If Not _MigrationPackage.IsDryRunMode Then
                        Try
                            ' Needs the MsolUser cached earlier, for example by the target
                            ' MsolUser test, for its ID.
                            Dim ourMsolUser As MsolUser = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserData"), MsolUser)
                            Dim customProps As New Dictionary(Of String, Object)
                            ' The link value is the source object's GUID in string form, stored
                            ' under the Office 365 custom attribute name mapped from the LDAP
                            ' name.
                            customProps.Add(ConvertCustomAttributeForO365(GlobalLinkAttribute), Selection.SourceRecipient.CurrentDirectoryObject.Guid.ToString)
                            ' The mailbox object returned by SetMailbox is cached as
                            ' "MsolUserMailboxData". DoCollaborationSuiteLinkedObjectTests365
                            ' later reads its link attribute from that entry.
                            Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData") = Ellerix365Proxy.SetMailbox(_MigrationPackage.TargetOffice365Info.Office365UserName, _MigrationPackage.TargetOffice365Info.Office365Password, ourMsolUser.ID, customProps)
                        Catch ex As Exception
                            ' Failure to stamp the link is logged as a warning only, and the
                            ' migration continues.
                            WarningEvent(Selection, "Could not write Ellerix LinkAttribute to target directory property '" & GlobalLinkAttribute & "'. The error was:" & ex.Message.ToString, 11)
                        End Try
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes to the target object unless they are linked by a Collaboration Suite connection agreement, in which case it relies on the LDS write-back to handle that.
    ''' </summary>
    ''' <param name="Selection"></param>
    ''' <remarks></remarks>
    Private Sub DoLinkMailboxesOnGlobalAttribute(ByVal Selection As MigrationSelection)

        'Need to determine if the DontInstallLinkAttributeOnNonMatchMailboxes master setting is turned off as if it's on, then we skip writing the GUID of the source to the target object.
        If ObtainAppSetting("DontInstallLinkAttributeOnNonMatchMailboxes", AppSettingType.Control_Setting, "Control", False, "") = False Then

            ' Same gating as the Office 365 variant, but it writes the LDAP attribute directly
            ' instead of going through the Office 365 proxy.
            If Not SourceAndTargetAreLinkedByCA Then
                If Not String.IsNullOrEmpty(GlobalLinkAttribute) Then
                    If Not _MigrationPackage.IsDryRunMode Then
                        Try
                            ' Stores the source object's GUID string in the named attribute on the
                            ' target directory object.
                            EllerixADHelperClass.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, Selection.SourceRecipient.CurrentDirectoryObject.Guid.ToString, True)
                        Catch ex As Exception
                            WarningEvent(Selection, "Could not write Ellerix LinkAttribute to target directory property '" & GlobalLinkAttribute & "'. The error was:" & ex.Message.ToString, 11)
                        End Try
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Records the target mailNickname attribute to the migration package's .dat file
    ''' </summary>
    ''' <param name="Selection"></param>
    Private Sub DoPreserveTargetAlias(ByVal Selection As MigrationSelection)
        ' Starts empty, so a missing or blank mailNickname writes nothing to the .dat file.
        Dim targetAlias As String = String.Empty

        'If attribute isn't present, the alias stays empty
        If Selection.TargetRecipient.CurrentDirectoryObject.Properties.Contains("mailNickname") Then
            ' The value is converted with CStr before the emptiness check below.
            targetAlias = CStr(GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "mailNickname", False))
        End If

        'If attribute is present, write it off to hidden file.
        If targetAlias <> String.Empty Then

            ' Loads the existing .dat contents before setting the property, so writing the file
            ' keeps the other properties stored there.
            Using props As New FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                props.GetDatafromFile(False)
                ' Saved under "TargetmailNickname", overwriting any value saved by an earlier run.
                props.SetProp("TargetmailNickname", targetAlias)
                props.WriteDataToFIle()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Saves the target's current proxyAddresses into the package .dat file, joined with vbCr, so
    ''' that DoExistingTargetProxyAddressesRestore can merge them back later. If the attribute is
    ''' absent, nothing is written and any earlier saved value stays.
    ''' </summary>
    Private Sub DoPreserveTargetProxyAdresses(ByVal Selection As MigrationSelection)
        Dim targetProxyAddresses As String() = Nothing

        'If attribute isn't present, the addresses stay Nothing
        If Selection.TargetRecipient.CurrentDirectoryObject.Properties.Contains("proxyAddresses") Then
            ' Read only when the attribute exists, so a target without proxyAddresses leaves the
            ' array as Nothing.
            targetProxyAddresses = GetProxyAddressesFromDirEntry(Selection.TargetRecipient.CurrentDirectoryObject, False)
        End If

        'If attribute is present, write it off to hidden file.
        If Not (targetProxyAddresses Is Nothing) Then

            Using props As New FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                props.GetDatafromFile(False)
                ' vbCr is the separator that the restore step splits on. An empty array is stored
                ' as an empty string, which the restore step reports as "no valid" addresses.
                props.SetProp("TargetProxyAddresses", String.Join(vbCr, targetProxyAddresses))
                props.WriteDataToFIle()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Compares the target mailbox's link attribute with the source object's GUID and sets
    ''' SourceAndTargetAreLinkedByCA. The GUIDs found are returned through the ByRef arguments. Only
    ''' a cross-link, where the target points at a different source, sets shouldReturn True. Every
    ''' path returns RunState.Failed, so callers must read shouldReturn.
    ''' </summary>
    Private Function DoCollaborationSuiteLinkedObjectTests365(ByVal Selection As MigrationSelection, ByRef srcObjectGuid As String, ByRef tgtObjectGuid As String, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False

        ' With no link attribute configured, the GUIDs and the flag are left unchanged.
        If Not String.IsNullOrEmpty(GlobalLinkAttribute) Then
            StatusEvent(Selection, "Found Ellerix Collaboration Suite Global Link Attribute '" & GlobalLinkAttribute & "' is in use for this target Exchange org. This attribute will not be copied from source to target", True, "1111", Nothing)
            ' Builds the Guid from the raw objectGuid bytes, and ToString gives the hyphenated
            ' form that the comparison below expects.
            srcObjectGuid = New Guid(GetBinaryProp(Selection.SourceRecipient.CurrentDirectoryObject, "objectGuid", True)).ToString()
            ' Relies on the "MsolUserMailboxData" entry having been cached earlier, for instance
            ' by SetMailbox in DoLinkMailboxesOnGlobalAttribute365.
            Dim tgtMDMailbox As Office365Mailbox = CType(Selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData"), Office365Mailbox)
            ' The raw link value is returned to the caller even when it does not look like a GUID.
            tgtObjectGuid = tgtMDMailbox.GetLinkAttribute(GlobalLinkAttribute)
            ' The pattern is unanchored and case-insensitive, so any value containing a GUID
            ' shape, with or without the "Migrating:" prefix, counts as a link. Anything else is
            ' treated as unlinked.
            If Not String.IsNullOrEmpty(tgtObjectGuid) AndAlso Regex.IsMatch(tgtObjectGuid, "(?:Migrating:)?[a-f0-9]{8}-(?:[a-z0-9]{4}-){3}[a-f0-9]{12}", RegexOptions.IgnoreCase) Then
                ' Linked means the value equals the source GUID, either alone or prefixed with
                ' "Migrating:", ignoring case.
                If tgtObjectGuid.Equals(srcObjectGuid, StringComparison.OrdinalIgnoreCase) OrElse tgtObjectGuid.Equals("Migrating:" & srcObjectGuid, StringComparison.OrdinalIgnoreCase) Then
                    SourceAndTargetAreLinkedByCA = True
                    StatusEvent(Selection, "LINKED: The source and target directory objects have been identified as linked objects by a Ellerix Collaboration Suite Connection Agreement", True, 1112, Nothing)
                Else
                    ' Cleared so the link writers above will still write to this target if the
                    ' caller goes on.
                    SourceAndTargetAreLinkedByCA = False
                    StatusEvent(Selection, "CROSS-LINKED: The target directory object has been identified as a linked object by a Ellerix Collaboration Suite Connection Agreement, but not to the current source object." & _
                                        "  The link attribute contains: " & tgtObjectGuid & ".  Migration will be aborted because target account appears to be linked with a different source account.  Either clear the link attribute (" & GlobalLinkAttribute & ") on the target object or force the related" & _
                                        " connection agreement to merge with this target object.", True, 1112, Nothing)
                    ' A target linked to another source ends processing of this selection.
                    shouldReturn = True
                    Return RunState.Failed
                End If
            Else
                ' Cleared so the link-attribute writers treat this pair as unlinked and stamp the
                ' source GUID.
                SourceAndTargetAreLinkedByCA = False
                StatusEvent(Selection, "UNLINKED: The source and target directory objects have been identified as unlinked objects by a Ellerix Collaboration Suite Connection Agreement", True, 1112, Nothing)
            End If
        End If

        ' Returned for the no-attribute, linked and unlinked cases alike, each with shouldReturn
        ' left False.
        Return RunState.Failed
    End Function

#End Region

End Class
