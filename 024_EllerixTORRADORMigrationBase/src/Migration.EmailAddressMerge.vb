' Builds the merged list of email proxy addresses for one migrated recipient and writes it to the
' target directory object or the target Office 365 mailbox; a separate routine resets the
' containerInfo attribute on a directory object. The Selection-based DoEmailAddresses reads source
' addresses through GetProxyAddressesFromDirEntry. It reads target addresses from the AD object,
' or from the "MsolUserMailboxData" entry in the target's AdditionalProperties. It then calls the
' array-based DoEmailAddresses overload up to three times: first to fold in extra addresses, then
' preserved target addresses, and finally to merge source with target while choosing one primary
' per address type. The result may be renamed for dry runs before being committed, and the Office
' 365 path records the applied list under "MsolUserMailboxProxys" for later use.
Imports System.IO

Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon

Imports System.Text
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.ExchangeExtensions
Imports Ellerix.CommonClasses.LDAP
Imports ImSOnlineProxy
Imports Ellerix.AutoDiscoverHelper
Partial Public Class Migration : Implements IDisposable

#Region "Actions"
#Region "AD Specific"
    ''' <summary>
    ''' Clears containerInfo on the directory object at path and then sets it to ValueToSet as a
    ''' string, using the credentials held in TDC. It does nothing when the object cannot be found,
    ''' and it swallows every error from the update and from the cleanup.
    ''' </summary>
    Private Sub DoLicUpdateInAD(ByVal path As String, ByVal TDC As EllerixDomainController, ByVal ValueToSet As Int32)

        Dim SourceEntry As DirectoryEntry = EllerixADHelper.GetAdObject(path, TDC.Domain, TDC.UserName, TDC.Password, False, True, Nothing)

        If SourceEntry IsNot Nothing Then

            Try
                ' The clear is committed on its own before SetProp writes the new value, so the
                ' old value is already removed even if the later write fails.
                SourceEntry.Properties("containerInfo").Clear()

                SourceEntry.CommitChanges()
                EllerixADHelperClass.SetProp(SourceEntry, "containerInfo", ValueToSet.ToString, True)
            Catch
            Finally
                ' Close and Dispose have their own Try so a cleanup failure cannot escape the
                ' Finally block.
                Try
                    SourceEntry.Close()
                    SourceEntry.Dispose()
                Catch
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when a required directory object is missing or processing fails. Returns an empty list when the
    ''' addresses were written, and the attempted addresses when a commit to the source or target
    ''' object failed.
    ''' </summary>
    Private Function DoEmailAddresses(ByVal Selection As MigrationSelection, ByVal PreserveTargetPrimaryAddresses As Boolean, ByVal AdditionalAddresses() As String) As ArrayList
        ' A source object is always required, but a target AD object is only required for
        ' non-Office 365 targets, because Office 365 targets are read from cached mailbox data
        ' instead.
        If Selection.SourceRecipient.CurrentDirectoryObject Is Nothing Then
            Return Nothing
        ElseIf (Not MigrationPackage.IsOffice365BasedTarget AndAlso Selection.TargetRecipient.CurrentDirectoryObject Is Nothing) Then
            Return Nothing
        End If

        ' Stays empty and is returned only when every write succeeds; the failure paths return the
        ' attempted address list or Nothing.
        Dim ReturnValue As New ArrayList

        Dim _SourceEntry As DirectoryEntry = Nothing
        Dim _TargetEntry As DirectoryEntry = Nothing
        Try


            _SourceEntry = Selection.SourceRecipient.CurrentDirectoryObject
            If Not MigrationPackage.IsOffice365BasedTarget Then
                _TargetEntry = Selection.TargetRecipient.CurrentDirectoryObject
            End If
            ' RefreshCache reloads attribute values before they are read; if it fails, the cached
            ' values are used as they are.
            Try
                _SourceEntry.RefreshCache()
                If Not MigrationPackage.IsOffice365BasedTarget Then
                    _TargetEntry.RefreshCache()
                End If
            Catch ex As Exception
                'Eat it
            End Try
            ' When the source version is From2003To2010_Classic_Match, the Is55Object flag is
            ' passed as True, so addresses are built from otherMailbox, rfc822Mailbox and
            ' textEncodedORaddress instead of proxyAddresses.
            Dim SourceSMTPAddresses() As String = GetProxyAddressesFromDirEntry(_SourceEntry, IIf(_MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.From2003To2010_Classic_Match, True, False))

            Dim TargetSMTPAddresses() As String
            If Not MigrationPackage.IsOffice365BasedTarget Then
                TargetSMTPAddresses = GetProxyAddressesFromDirEntry(_TargetEntry)
            Else
                ' DirectCast throws if the mailbox entry is absent or of another type, and the
                ' outer Catch then makes the method return Nothing.
                Dim targetMailbox As Ellerix.MSOL.Office365Mailbox = DirectCast(Selection.TargetRecipient.AdditionalProperties.Item("MsolUserMailboxData"), Ellerix.MSOL.Office365Mailbox)
                TargetSMTPAddresses = targetMailbox.EmailAddresses.ToArray
            End If

            If AdditionalAddresses IsNot Nothing AndAlso AdditionalAddresses.Length > 0 Then
                StatusEvent(Selection, "The following additional addresses will be added to the Email Addresses collection:" & vbCrLf & String.Join(vbCrLf, AdditionalAddresses), False, 1599, Nothing)
                Dim FromParentRunDRConversion As String = ""
                ' AdditionalAddresses are passed as the second (target) argument with preservation
                ' off, so the existing target primaries stay primary and the extra addresses are
                ' added as secondaries; the primary returned through the ByRef argument is
                ' discarded.
                TargetSMTPAddresses = DoEmailAddresses(TargetSMTPAddresses, AdditionalAddresses, False, FromParentRunDRConversion)
            End If

            If Not MigrationPackage.IsOffice365BasedTarget Then
                ' When the PreserveExistingTargetProxyAddresses setting evaluates to 0, the
                ' target's stored proxy list is not merged in.
                If HelperClass.ObtainAppSetting("PreserveExistingTargetProxyAddresses", HelperClass.AppSettingType.Control, "Control", False, "") = 0 Then
                Else
                    If Selection.TargetRecipient.TargetProxyAddresses IsNot Nothing Then
                        Dim FromParentRunDRConversion As String = ""
                        ' Preservation is on here, so a primary marked in the stored
                        ' TargetProxyAddresses wins over the current target primary of the same
                        ' type.
                        TargetSMTPAddresses = DoEmailAddresses(TargetSMTPAddresses, Selection.TargetRecipient.TargetProxyAddresses, True, FromParentRunDRConversion)
                    End If
                End If

            End If

            Dim TargetPrimarySMTP As String = ""
            ' Final merge: source first, target second. TargetPrimarySMTP receives the chosen
            ' primary SMTP address with its "SMTP:" prefix, or stays empty if there is no SMTP
            ' type at all.
            Dim DoEmailAddressesReturnValueObject() As String = DoEmailAddresses(SourceSMTPAddresses, TargetSMTPAddresses, PreserveTargetPrimaryAddresses, TargetPrimarySMTP)

            If _MigrationPackage.IsDryRunMode Then
                'Rename existing source addresses so that we don't trespass on them
                If HelperClass.ObtainAppSetting("DryRunUniqueEmailAddresses", HelperClass.AppSettingType.String, "Control", False, "") = True Then
                    ' The random option makes each renamed address carry the current tick count;
                    ' Now.Ticks is read again for every address, so numbers can differ within one
                    ' list.
                    Dim MakeDryRunAddressesRandom As Boolean = HelperClass.ObtainAppSetting("RandomizeDryRunAddresses", HelperClass.AppSettingType.String, "Control", False, "")
                    If DoEmailAddressesReturnValueObject Is Nothing OrElse DoEmailAddressesReturnValueObject.Length = 0 Then
                    Else
                        For i As Int32 = 0 To DoEmailAddressesReturnValueObject.Length - 1
                            ' Any address starting with smtp in any case is renamed by inserting
                            ' "DR_" after the colon, and the case of the prefix is kept. For
                            ' example, "smtp:a@d" becomes "smtp:DR_a@d", or "smtp:DR_<ticks>_a@d"
                            ' when randomized.
                            If DoEmailAddressesReturnValueObject(i).StartsWith("smtp", StringComparison.InvariantCultureIgnoreCase) Then
                                If DoEmailAddressesReturnValueObject(i).StartsWith("SMTP", StringComparison.InvariantCulture) Then
                                    Dim DryRunNumber As String = If(MakeDryRunAddressesRandom, Now.Ticks.ToString() & "_", "")
                                    DoEmailAddressesReturnValueObject(i) = "SMTP:DR_" & DryRunNumber & DoEmailAddressesReturnValueObject(i).Remove(0, DoEmailAddressesReturnValueObject(i).IndexOf(":") + 1)
                                    ' The renamed primary replaces TargetPrimarySMTP, so the mail
                                    ' attribute later matches the dry-run address.
                                    TargetPrimarySMTP = DoEmailAddressesReturnValueObject(i)
                                Else
                                    Dim DryRunNumber As String = If(MakeDryRunAddressesRandom, Now.Ticks.ToString() & "_", "")
                                    DoEmailAddressesReturnValueObject(i) = "smtp:DR_" & DryRunNumber & DoEmailAddressesReturnValueObject(i).Remove(0, DoEmailAddressesReturnValueObject(i).IndexOf(":") + 1)
                                End If
                            Else
                                If DoEmailAddressesReturnValueObject(i).StartsWith("HASDELEG", StringComparison.CurrentCultureIgnoreCase) Then
                                    DoEmailAddressesReturnValueObject(i) = "DRHASDELE:" & DoEmailAddressesReturnValueObject(i).Remove(0, DoEmailAddressesReturnValueObject(i).IndexOf(":") + 1)
                                Else
                                    ' For other types, "DR" is prepended to the type. Types longer
                                    ' than 7 characters are first cut to 7, so an 8-character type
                                    ' "ABCDEFGH" becomes "DRABCDEFG", while "X400:..." becomes
                                    ' "DRX400:...".
                                    Dim ProxyPrefix As String = Split(DoEmailAddressesReturnValueObject(i), ":")(0)
                                    If ProxyPrefix.Length > 7 Then
                                        ProxyPrefix = "DR" & ProxyPrefix.Substring(0, 7) & ":"
                                        DoEmailAddressesReturnValueObject(i) = ProxyPrefix & DoEmailAddressesReturnValueObject(i).Remove(0, DoEmailAddressesReturnValueObject(i).IndexOf(":") + 1)
                                    Else
                                        DoEmailAddressesReturnValueObject(i) = "DR" & DoEmailAddressesReturnValueObject(i)
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ' This only applies to AD targets. It writes the policy-exclusion constant to
                    ' msexchpoliciesexcluded so target policies do not regenerate addresses for
                    ' the dry-run object.
                    If Not MigrationPackage.IsOffice365BasedTarget AndAlso HelperClass.ObtainAppSetting("DryRunExcludeFromEmailPolicies", HelperClass.AppSettingType.String, "Control", False, "") = True Then
                        StatusEvent(Selection, "Excluding Dry-Run user from target email address policies", True, 1601, Nothing)
                        SetProp(_TargetEntry, "msexchpoliciesexcluded", EnumAndConstant.Const_MsExchangePoliciesExcludedGUID, True)
                    End If
                End If

            Else
                ' For real runs that keep the source primaries, the object is moved out of
                ' automatic email address policies, as the status message below reports.
                If Not MigrationPackage.IsOffice365BasedTarget AndAlso PreserveTargetPrimaryAddresses = False Then
                    Dim _currentPoliciesIncluded As List(Of String) = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(_TargetEntry, "msExchPoliciesIncluded"))

                    For Each policy As String In _currentPoliciesIncluded
                        If policy.Equals(EnumAndConstant.Const_MsExchangePoliciesExcludedGUID, StringComparison.OrdinalIgnoreCase) Then
                            ' Exit For directly after Remove is required because continuing to
                            ' enumerate a modified List would throw.
                            _currentPoliciesIncluded.Remove(policy)
                            Ellerix.CommonClasses.LDAP.Common.SetProp(_TargetEntry, "msExchPoliciesIncluded", _currentPoliciesIncluded.ToArray, True)
                            Exit For
                        End If
                    Next

                    ' msExchPoliciesExcluded
                    _currentPoliciesIncluded = New List(Of String)(Ellerix.CommonClasses.LDAP.Common.GetStringArray(_TargetEntry, "msExchPoliciesExcluded"))
                    ' foundOne stays True only when the constant is absent, so the constant is
                    ' appended at most once before msExchPoliciesExcluded is rewritten.
                    Dim foundOne As Boolean = True
                    For Each policy As String In _currentPoliciesIncluded
                        If policy.Equals(EnumAndConstant.Const_MsExchangePoliciesExcludedGUID, StringComparison.OrdinalIgnoreCase) Then
                            foundOne = False
                            Exit For
                        End If
                    Next
                    If foundOne Then
                        _currentPoliciesIncluded.Add(EnumAndConstant.Const_MsExchangePoliciesExcludedGUID)
                    End If
                    Ellerix.CommonClasses.LDAP.Common.SetProp(_TargetEntry, "msExchPoliciesExcluded", _currentPoliciesIncluded.ToArray, True)
                    StatusEvent(Selection, "Source Primary addresses have been preserved by excluding the user from target email address policies", True, 1601, Nothing)

                End If
            End If


            ' An empty merge result only raises a warning and returns an empty list, the same
            ' value a successful write returns.
            If Not (DoEmailAddressesReturnValueObject Is Nothing OrElse DoEmailAddressesReturnValueObject.Length = 0) Then
                Dim ShouldLog = True
                If _MigrationPackage.IsDryRunMode Then
                    ' In dry runs with unique addresses, the dry-run wording (event 1601) replaces
                    ' the normal log entry (event 1600).
                    If HelperClass.ObtainAppSetting("DryRunUniqueEmailAddresses", HelperClass.AppSettingType.String, "Control", False, "") = True Then
                        StatusEvent(Selection, "Attempting to add the following Dry-Run email addresses to the target object:" & vbCrLf & String.Join(vbCrLf, DoEmailAddressesReturnValueObject), True, 1601, Nothing)
                        ShouldLog = False
                    End If
                End If
                If ShouldLog Then
                    StatusEvent(Selection, "Attempting to add the following email addresses to the target object:" & vbCrLf & String.Join(vbCrLf, DoEmailAddressesReturnValueObject), True, 1600, Nothing)
                End If
            Else
                WarningEvent("No addresses were found on either the source or target objects.  Please review the data for the accounts as this is not an expected result", 1600)
                Return New ArrayList(DoEmailAddressesReturnValueObject)
            End If



            If Not MigrationPackage.IsOffice365BasedTarget Then
                ' The clear is committed separately so the new values replace the old ones rather
                ' than being appended. If that commit fails, it is only logged, and the AddRange
                ' values are committed later together with mail.
                _TargetEntry.Properties(EnumAndConstant.Prop_ProxyAddresses).Clear()
                Try
                    _TargetEntry.CommitChanges()
                Catch ex As Exception
                    WarningEvent("A problem occurred when attempting to clear the Target Object's addresses in preparation for adding the adjusted addresses" & vbCrLf & ex.Message, 200)
                End Try
                _TargetEntry.Properties(EnumAndConstant.Prop_ProxyAddresses).AddRange(DoEmailAddressesReturnValueObject)
            Else
                StatusEvent(Selection, "Getting list of Accepted Domains from Office 365.", True, 4543, Nothing)
                Dim office365Domains As List(Of Ellerix.MSOL.MSOLDomain) = Ellerix365Proxy.GetMSOLDomains(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password)
                Dim DomainListString As New StringBuilder
                DomainListString.Append("                Domain Name").Append(" | ").Append("Domain Status").AppendLine(" | Capabilities")
                Dim ExchangeSMTPDomains As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                For Each Domain In office365Domains
                    DomainListString.Append("                ").Append(Domain.Name).Append(" | ").Append(Domain.Status).Append(" | ").AppendLine(Domain.Capabilities.ToString)
                    ' Only domains that are both verified and carry the EXCH capability flag
                    ' accept active SMTP addresses; the full domain list is still logged as a
                    ' table.
                    If (Domain.Capabilities And Ellerix.MSOL.MSOLDomain.DomainCapability.EXCH) = Ellerix.MSOL.MSOLDomain.DomainCapability.EXCH AndAlso Domain.Status = Ellerix.MSOL.MSOLDomain.DomainStatus.verified Then
                        ExchangeSMTPDomains.Add(Domain.Name)

                    End If
                Next

                StatusEvent(Selection, "Retrieved list of Accepted Domains from Office 365." & vbCrLf & DomainListString.ToString, True, 4543, Nothing)
                'Convert any smtp address from unverified Domain to legacy proxy
                Dim UpdatedProxyAddressTobeSet As New List(Of String)
                Dim UnverifiedDomains As New List(Of String)
                For Each Proxy In DoEmailAddressesReturnValueObject
                    ' SMTP addresses in a domain outside that set are kept as legacy by prefixing
                    ' "L" or "l" with the original case preserved, so "SMTP:x@d" becomes
                    ' "LSMTP:x@d". SMTP entries without "@" are left out entirely, and non-SMTP
                    ' types pass through unchanged.
                    If Proxy.StartsWith("smtp:", StringComparison.OrdinalIgnoreCase) Then
                        If Proxy.Contains("@") Then
                            If ExchangeSMTPDomains.Any(Function(Domain As String)
                                                           Return Proxy.EndsWith("@" & Domain, StringComparison.OrdinalIgnoreCase)
                                                       End Function) Then
                                UpdatedProxyAddressTobeSet.Add(Proxy)
                            Else
                                If Proxy.StartsWith("SMTP") Then
                                    UpdatedProxyAddressTobeSet.Add("L" & Proxy)
                                Else
                                    UpdatedProxyAddressTobeSet.Add("l" & Proxy)
                                End If
                                UnverifiedDomains.Add(Proxy)
                            End If
                        End If
                    Else
                        UpdatedProxyAddressTobeSet.Add(Proxy)
                    End If
                Next
                If UnverifiedDomains.Count <> 0 Then
                    StatusEvent(Selection, "The following proxy addresses could not be copied as active addresses to the target Office 365 mailbox because they are not Accepted SMTP Domains in office 365. To preserve the source addresses, they have been marked with an 'L' for legacy (i.e. LSMTP:User@domain.com): " & String.Join(vbCrLf, UnverifiedDomains.ToArray), True, 4545, Nothing)
                End If
                ' In CloudMoveOfflineData the merged list without legacy marking is written back
                ' to the source AD object, and the marked list is only stored in
                ' AdditionalProperties rather than sent to Office 365.
                If _MigrationPackage.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.CloudMoveOfflineData Then
                    Selection.SourceRecipient.CurrentDirectoryObject.Properties(EnumAndConstant.Prop_ProxyAddresses).Clear()
                    Try
                        Selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
                    Catch ex As Exception
                        WarningEvent("A problem occurred when attempting to clear the source Object's addresses in preparation for adding the adjusted addresses" & vbCrLf & ex.Message, 200)
                    End Try
                    Try
                        Selection.SourceRecipient.CurrentDirectoryObject.Properties(EnumAndConstant.Prop_ProxyAddresses).AddRange(DoEmailAddressesReturnValueObject)
                        Selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
                    Catch ex As Exception
                        WarningEvent("A problem occurred while committing the addresses to the source object" & vbCrLf & ex.Message, 1600)
                        Return New ArrayList(DoEmailAddressesReturnValueObject)
                    End Try
                    Selection.TargetRecipient.AdditionalProperties.Item("MsolUserMailboxProxys") = UpdatedProxyAddressTobeSet
                Else
                    ' The mailbox is updated through the user ID from the cached "MsolUserData"
                    ' entry, and the mailbox returned by SetMailbox replaces the cached
                    ' "MsolUserMailboxData".
                    Dim targetMsolUser As MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties.Item("MsolUserData")
                    Dim ValueToSet As New Dictionary(Of String, Object)
                    ValueToSet.Add("EmailAddresses", UpdatedProxyAddressTobeSet.ToArray)
                    Try
                        StatusEvent(Selection, "Setting the following proxy addresses on the Office 365 user." & vbCrLf & vbTab & String.Join(vbCrLf & vbTab, UpdatedProxyAddressTobeSet.ToArray), True, 4544, Nothing)
                        Selection.TargetRecipient.AdditionalProperties.Item("MsolUserMailboxData") = Ellerix365Proxy.SetMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, targetMsolUser.ID,
                                                                                                              ValueToSet)
                        StatusEvent(Selection, "Set proxy addresses for Office 365 user.", True, 4544, Nothing)
                        Selection.TargetRecipient.AdditionalProperties.Item("MsolUserMailboxProxys") = UpdatedProxyAddressTobeSet
                    Catch ex As Exception
                        ' On failure the stored proxy list is removed so later steps cannot treat
                        ' an unapplied list as set; the attempted list is returned.
                        If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserMailboxProxys") Then
                            Selection.TargetRecipient.AdditionalProperties.Remove("MsolUserMailboxProxys")

                        End If
                        WarningEvent("A problem occurred when attempting to set the Target office 365 Object's addresses." & vbCrLf & ex.Message, 200)
                        Return New ArrayList(DoEmailAddressesReturnValueObject)
                    End Try

                End If
            End If
            If Not MigrationPackage.IsOffice365BasedTarget Then
                ' An IndexOf result of -1 plus 1 gives 0, so the prefix is stripped only when a
                ' colon exists. For example, "SMTP:a@d" sets mail to "a@d". If no SMTP primary was
                ' found, mail is set to an empty string.
                If TargetPrimarySMTP.IndexOf(":") + 1 <> 0 Then
                    _TargetEntry.Properties("mail").Value = TargetPrimarySMTP.Remove(0, TargetPrimarySMTP.IndexOf(":") + 1)
                Else
                    _TargetEntry.Properties("mail").Value = TargetPrimarySMTP
                End If

                Try
                    ' This commit writes both the re-added proxyAddresses and mail. A failure here
                    ' returns the attempted list so the caller can tell that the target was left
                    ' cleared or partly written.
                    _TargetEntry.CommitChanges()

                Catch ex As Exception
                    WarningEvent("A problem occurred while committing the addresses to the target object" & vbCrLf & ex.Message, 1600)
                    Return New ArrayList(DoEmailAddressesReturnValueObject)
                End Try
            End If

        Catch ex As Exception
            ' Any unhandled exception, including missing cached Office 365 data, ends processing
            ' with Nothing instead of a list.
            WarningEvent("An exception occurred while processing email addresses:" & vbCrLf & ex.ToString, 1600)
            Return Nothing
        End Try

        Return ReturnValue
    End Function

#End Region
#End Region


    ''' <summary>
    ''' Returns the directory object's addresses as "type:address" strings, or an empty array when
    ''' the object is Nothing, has no proxyAddresses in the normal mode, or reading fails.
    ''' </summary>
    Private Function GetProxyAddressesFromDirEntry(ByVal DirEntry As DirectoryEntry, Optional ByVal Is55Object As Boolean = False) As String()

        If DirEntry Is Nothing Then
            Return New String() {}
        ElseIf Is55Object = False AndAlso EllerixADHelperClass.GetStringProp(DirEntry, EnumAndConstant.Prop_ProxyAddresses, vbCr) = "" Then
            Return New String() {}
        Else
            Try
                Dim returnobject As New List(Of String)

                If Is55Object = False Then

                    For Each PRoxyAddress In EllerixADHelperClass.GetStringProp(DirEntry, EnumAndConstant.Prop_ProxyAddresses, vbCr).Split(Chr(13))
                        returnobject.Add(PRoxyAddress)
                    Next
                Else
                    Dim otherMailboxText As String = EllerixADHelperClass.GetStringProp(DirEntry, "otherMailbox", vbCr)
                    If otherMailboxText <> "" Then
                        ' Each otherMailbox value of the form "TYPE$addr$rest" becomes
                        ' "TYPE:addr$rest". For example, ["X500","a","b"] builds "X500" then
                        ' "X500:a" then "X500:a$b". Empty pieces are dropped, and values without
                        ' "$" are skipped.
                        For Each item In otherMailboxText.Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                            If item.Contains("$") Then
                                Dim data = item.ToString.Split(New String() {"$"}, StringSplitOptions.RemoveEmptyEntries)
                                Dim EmailAddress As String = String.Empty
                                For x As Integer = 0 To data.Length - 1
                                    If x = 1 Then
                                        EmailAddress &= ":"
                                    End If
                                    If x > 1 Then
                                        EmailAddress = EmailAddress & "$" & data(x)
                                    Else
                                        EmailAddress &= data(x)
                                    End If
                                Next
                                returnobject.Add(EmailAddress)
                            End If
                        Next
                    End If

                    If EllerixADHelperClass.GetStringProp(DirEntry, "rfc822Mailbox", vbCr) <> "" Then
                        ' rfc822Mailbox is added as the primary SMTP entry and
                        ' textEncodedORaddress as an X400 entry, each only when non-empty.
                        returnobject.Add("SMTP:" & EllerixADHelperClass.GetStringProp(DirEntry, "rfc822Mailbox", vbCr))
                    End If

                    If EllerixADHelperClass.GetStringProp(DirEntry, "textEncodedORaddress", vbCr) <> "" Then
                        returnobject.Add("X400:" & EllerixADHelperClass.GetStringProp(DirEntry, "textEncodedORaddress", vbCr))
                    End If
                End If

                Return returnobject.ToArray
            Catch
                Return New String() {}
            End Try
        End If


    End Function
    ''' <summary>
    ''' Merges two "type:address" arrays into one list with a single primary per type. A leading
    ''' uppercase letter marks a primary, for example "SMTP:" versus "smtp:". The input arrays are
    ''' modified in place, because primary entries have their prefix lowercased.
    ''' </summary>
    Private Function DoEmailAddresses(ByVal SourceProxyAddresses() As String, ByVal TargetProxyAddresses() As String, ByVal PreserveTargetPrimaryAddresses As Boolean, ByRef PrimarySMTP As String) As String()
        ' Both primary maps key the lowercased type to the address without prefix. SourceAndTarget
        ' maps each lowercased type to entries keyed by the hash of the lowercased address, so
        ' addresses that differ only in case collapse to one entry. Source is read first, so its
        ' casing is kept.
        Dim SourcePrimaryAddresses As New Dictionary(Of String, String)
        Dim TargetPrimaryAddresses As New Dictionary(Of String, String)
        Dim SourceAndTarget As New Dictionary(Of String, Dictionary(Of Int32, String))

        Try
            Dim addressCount As Int32 = SourceProxyAddresses.Length
            For i As Int32 = 0 To addressCount
                ' A split limit of 2 splits only at the first colon, so addresses that contain
                ' colons stay whole; entries with no colon are skipped.
                Dim SplitAddress() As String = SourceProxyAddresses(i).Split(":".ToCharArray, 2)
                If SplitAddress.Length < 2 Then Continue For
                If Char.IsUpper(SourceProxyAddresses(i).Chars(0)) Then
                    Try
                        ' Add throws on a second primary of the same type, and the empty Catch
                        ' keeps the first one.
                        SourcePrimaryAddresses.Add(SplitAddress(0).ToLower, SplitAddress(1))
                    Catch
                    End Try
                    SourceProxyAddresses(i) = String.Format("{0}:{1}", SplitAddress(0).ToLower, SplitAddress(1))
                End If
                If Not SourceAndTarget.ContainsKey(SplitAddress(0).ToLower) Then
                    SourceAndTarget.Add(SplitAddress(0).ToLower, New Dictionary(Of Int32, String))
                End If
                If Not SourceAndTarget.Item(SplitAddress(0).ToLower).ContainsKey(SplitAddress(1).ToLower.GetHashCode) Then
                    SourceAndTarget.Item(SplitAddress(0).ToLower).Add(SplitAddress(1).ToLower.GetHashCode, SplitAddress(1))
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            Dim addressCount As Int32 = TargetProxyAddresses.Length
            For i As Int32 = 0 To addressCount
                Dim SplitAddress() As String = TargetProxyAddresses(i).Split(":".ToCharArray, 2)
                If SplitAddress.Length < 2 Then Continue For

                If Char.IsUpper(TargetProxyAddresses(i).Chars(0)) Then
                    ' The ContainsKey check keeps the first target primary per type, matching the
                    ' first-wins rule used for the source.
                    If Not TargetPrimaryAddresses.ContainsKey(SplitAddress(0).ToLower) Then
                        TargetPrimaryAddresses.Add(SplitAddress(0).ToLower, SplitAddress(1))
                    End If
                    TargetProxyAddresses(i) = String.Format("{0}:{1}", SplitAddress(0).ToLower, SplitAddress(1))
                End If

                If Not SourceAndTarget.ContainsKey(SplitAddress(0).ToLower) Then
                    SourceAndTarget.Add(SplitAddress(0).ToLower, New Dictionary(Of Int32, String))
                End If
                If Not SourceAndTarget.Item(SplitAddress(0).ToLower).ContainsKey(SplitAddress(1).ToLower.GetHashCode) Then
                    SourceAndTarget.Item(SplitAddress(0).ToLower).Add(SplitAddress(1).ToLower.GetHashCode, SplitAddress(1))
                End If

            Next
        Catch ex As Exception

        End Try

        ' Each type chooses its primary in up to three passes: first the target primary if
        ' preservation is on, then the source primary, then the first entry. For example, source
        ' {"SMTP:a@x","smtp:b@x"} and target {"SMTP:c@y"} give "SMTP:a@x" without preservation and
        ' "SMTP:c@y" with it.
        For Each ProxyType As String In SourceAndTarget.Keys
            Dim FoundPrimary As Boolean = False
            Dim ValueList As Dictionary(Of Int32, String) = SourceAndTarget(ProxyType)
            If PreserveTargetPrimaryAddresses Then
                ' Keys are copied into a new List because assigning item values while enumerating
                ' the dictionary's own key collection would throw.
                For Each Hash As Int32 In New List(Of Int32)(ValueList.Keys)
                    If TargetPrimaryAddresses.ContainsKey(ProxyType) AndAlso String.Equals(ValueList.Item(Hash), TargetPrimaryAddresses.Item(ProxyType), StringComparison.OrdinalIgnoreCase) Then
                        ValueList.Item(Hash) = ValueList.Item(Hash).Insert(0, ProxyType.ToUpper & ":")
                        If ProxyType.Equals("SMTP", StringComparison.OrdinalIgnoreCase) Then
                            PrimarySMTP = ValueList.Item(Hash)
                        End If
                        FoundPrimary = True
                    Else
                        ValueList.Item(Hash) = ValueList.Item(Hash).Insert(0, ProxyType & ":")
                    End If
                Next
            End If
            If FoundPrimary = False Then
                For Each Hash As Int32 In New List(Of Int32)(ValueList.Keys)
                    ' Prefixes added by the first pass are stripped first, so every value is
                    ' re-prefixed exactly once in this pass.
                    If ValueList.Item(Hash).StartsWith(ProxyType & ":", StringComparison.OrdinalIgnoreCase) Then
                        ValueList.Item(Hash) = ValueList.Item(Hash).Remove(0, ProxyType.Length + 1)
                    End If

                    If SourcePrimaryAddresses.ContainsKey(ProxyType) AndAlso String.Equals(ValueList.Item(Hash), SourcePrimaryAddresses.Item(ProxyType), StringComparison.OrdinalIgnoreCase) Then
                        ValueList.Item(Hash) = ValueList.Item(Hash).Insert(0, ProxyType.ToUpper & ":")
                        If ProxyType.Equals("SMTP", StringComparison.OrdinalIgnoreCase) Then
                            PrimarySMTP = ValueList.Item(Hash)
                        End If
                        FoundPrimary = True
                    Else
                        ValueList.Item(Hash) = ValueList.Item(Hash).Insert(0, ProxyType & ":")
                    End If
                Next
            End If
            If FoundPrimary = False Then
                ' If neither side has a primary for this type, the first entry in enumeration
                ' order becomes primary; the other entries already carry lowercase prefixes from
                ' the second pass.
                For Each Hash As Int32 In New List(Of Int32)(ValueList.Keys)
                    If ValueList.Item(Hash).StartsWith(ProxyType & ":", StringComparison.OrdinalIgnoreCase) Then
                        ValueList.Item(Hash) = ValueList.Item(Hash).Remove(0, ProxyType.Length + 1)
                    End If
                    ValueList.Item(Hash) = ValueList.Item(Hash).Insert(0, ProxyType.ToUpper & ":")
                    If ProxyType.Equals("SMTP", StringComparison.OrdinalIgnoreCase) Then
                        PrimarySMTP = ValueList.Item(Hash)
                    End If
                    Exit For
                Next
            End If
        Next

        Dim ReturnValueList As New List(Of String)
        ' The flattened result is grouped by type in the order each type was first seen, source
        ' types before target-only types.
        For Each ValueList As Dictionary(Of Int32, String) In SourceAndTarget.Values
            For Each Value As String In ValueList.Values
                ReturnValueList.Add(Value)
            Next
        Next

        Return ReturnValueList.ToArray
    End Function
End Class
