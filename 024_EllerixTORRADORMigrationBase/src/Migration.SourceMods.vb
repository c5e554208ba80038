' DoSourceMods marks a source directory recipient as migrated. It rewrites its addresses and alias
' and, depending on settings, changes its legacyExchangeDN, OWA access, address-list visibility,
' forwarding, info note and Windows account state. Before most changes it pushes a RollBackProp
' (owner Source, property name, prior value) onto the shared _RollBackProps stack, so a rollback
' can restore the entries in reverse order. Each step commits on its own and catches its own
' failure, usually adding it to _Exceptions and raising WarningEvent, so one failed step does not
' stop the ones after it. Settings read through HelperClass.ObtainAppSetting and the UI options in
' _MigrationPackage decide which steps run.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.Exchange2003
Imports PrjEnums = Ellerix.TORRADORCommon.EnumAndConstant
Imports PrjConsts = Ellerix.TORRADORCommon.EnumAndConstant

Imports System.DirectoryServices

Partial Public Class Migration
    Implements IDisposable

#Region "Private Variables"
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Does nothing unless Selection and its source CurrentDirectoryObject are both set; every
    ''' later step works on that single DirectoryEntry.
    ''' </summary>
    Private Sub DoSourceMods(ByVal Selection As MigrationSelection)

        Dim sourceADEntry As DirectoryEntry

        If Selection IsNot Nothing AndAlso Selection.SourceRecipient.CurrentDirectoryObject IsNot Nothing Then
            sourceADEntry = Selection.SourceRecipient.CurrentDirectoryObject


            Try
                ' A failure to exclude the object from address policies is recorded and warned
                ' about, and the address rewrite below still runs.
                SetProp(sourceADEntry, "msexchpoliciesexcluded", PrjEnums.Const_MsExchangePoliciesExcludedGUID, True)
            Catch ex As Exception
                _Exceptions.Add(ex)
                WarningEvent(Selection, PrjEnums.STR_CouldNotDisableEmailAddressGenerationForSourceOb, 822)
            End Try

            Dim modifiedEMailAddresses As New List(Of String)
            Dim oldPrimaryDomain As String
            Dim sourceMailAddress As String = String.Empty
            ' The address rewrite runs only when the object has at least one proxyAddresses value.
            If EllerixADHelperClass.GetStringProp(sourceADEntry, "proxyAddresses", vbCr) <> "" Then
                Dim RollBackProp As New RollBackProp
                RollBackProp.Owner = FocusObject.Source
                RollBackProp.PropName = "proxyAddresses"
                ' GetProp captures the whole multi-valued proxyAddresses before it is replaced,
                ' not the CR-joined string form.
                RollBackProp.Value = EllerixADHelperClass.GetProp(sourceADEntry, "proxyAddresses", False)
                _RollBackProps.Push(RollBackProp)

                Dim proxyAl As String = EllerixADHelperClass.GetStringProp(sourceADEntry, "proxyAddresses", vbCr)
                If String.IsNullOrEmpty(oldPrimaryDomain) Then
                    For Each eMailAddress As String In proxyAl.Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                        If eMailAddress.StartsWith("SMTP:") Then oldPrimaryDomain = eMailAddress.Split("@"c)(1)
                        modifiedEMailAddresses.Add("$" & eMailAddress)
                    Next
                End If
                ' Records the target's distinguished name in the address list as a "MIGRATED:"
                ' entry.
                modifiedEMailAddresses.Add("MIGRATED:" & Selection.TargetRecipient.TargetDN)

                If Selection.SourceRecipient.PrimarySmtp(False) <> String.Empty AndAlso Selection.SourceRecipient.PrimarySmtp(False) IsNot Nothing Then
                    ' With UseAltSMTPConventionOnSourceMod on and an "@" in the primary address,
                    ' the new address is ParsedSMTPforSourceMods & "@" & ParsedSMTP(1). Otherwise
                    ' it is built as "<ParsedSMTPforSourceMods>.HasBeenMigratedTo.<target version
                    ' name>@contoso.com", using the old primary domain.
                    If HelperClass.ObtainAppSetting("UseAltSMTPConventionOnSourceMod", HelperClass.AppSettingType.Control, "Control", False, "") = True AndAlso Selection.SourceRecipient.PrimarySmtp(False).Contains("@") Then
                        sourceMailAddress = Selection.SourceRecipient.ParsedSMTPforSourceMods & "@" & Selection.SourceRecipient.ParsedSMTP(1)
                    Else
                        sourceMailAddress = Selection.SourceRecipient.ParsedSMTPforSourceMods & ".HasBeenMigratedTo." & [Enum].GetName(GetType(MigrationType.ExchangeVersion), _MigrationPackage.MigrationType.TargetExchangeVersion).ToString() & "@" & oldPrimaryDomain
                    End If
                Else

                    ' With no primary SMTP address, the local part is SamAccountName followed by
                    ' the current tick count in hex, so repeated runs produce different addresses.
                    sourceMailAddress = Selection.SourceRecipient.SamAccountName & DateTime.Now.Ticks.ToString("X") & ".HasBeenMigratedTo." & [Enum].GetName(GetType(MigrationType.ExchangeVersion), _MigrationPackage.MigrationType.TargetExchangeVersion).ToString() & "@" & oldPrimaryDomain
                End If

                ' Because every old entry now starts with "$", this uppercase "SMTP:" entry is the
                ' only primary address in the new list.
                modifiedEMailAddresses.Add("SMTP:" & sourceMailAddress)

                ' The list replaces proxyAddresses outright, and mail is set to the same new
                ' address, so both change together in a single commit.
                sourceADEntry.Properties("proxyAddresses").Value = modifiedEMailAddresses.ToArray
                sourceADEntry.Properties("mail").Value = sourceMailAddress
                ' If the commit fails, the rollback entry pushed above stays on the stack anyway.
                Try
                    sourceADEntry.CommitChanges()
                    StatusEvent(Selection, "Source's Email Addresses have been modified as follows:" & vbNewLine & String.Join(vbNewLine, modifiedEMailAddresses.ToArray), False, 3784, Nothing)
                Catch ex As Exception
                    Me._Exceptions.Add(ex)
                    WarningEvent(Selection, PrjEnums.STR_CouldNotModifyEmailAddressesForSourceObjectYouWI, 826)
                End Try
            End If
            If EllerixADHelperClass.GetStringProp(sourceADEntry, "mailNickname", vbCr) <> "" Then
                Dim RollBackProp As New RollBackProp
                RollBackProp.Owner = FocusObject.Source
                RollBackProp.PropName = "mailNickname"
                ' The alias is saved as a string and then prefixed, so "jdoe" becomes "MIG$jdoe".
                RollBackProp.Value = EllerixADHelperClass.GetStringProp(sourceADEntry, "mailNickname", vbCr)
                _RollBackProps.Push(RollBackProp)
                Try
                    sourceADEntry.Properties("mailNickname").Value = "MIG$" & EllerixADHelperClass.GetStringProp(sourceADEntry, "mailNickname", vbCr)
                    sourceADEntry.CommitChanges()
                Catch ex As Exception
                    Me._Exceptions.Add(ex)
                    WarningEvent(Selection, PrjEnums.STR_CouldNotModifyAliasForSourceObjectYouMayNeedToSe, 822)
                End Try
            End If
            ' legacyExchangeDN changes only when the UI coexistence option or the ForceIntraOrg
            ' app setting asks for it.
            If _MigrationPackage.UISettings.UIMigrationOptions.ModifySourceLegacyDNWhenCoexisting OrElse HelperClass.ObtainAppSetting("ForceIntraOrg", HelperClass.AppSettingType.Control, "Control", False, "") = True Then


                If EllerixADHelperClass.GetStringProp(sourceADEntry, "legacyExchangeDN", vbCr) <> "" Then
                    Dim RollBackProp As New RollBackProp
                    RollBackProp.Owner = FocusObject.Source
                    RollBackProp.PropName = "legacyExchangeDN"
                    RollBackProp.Value = EllerixADHelperClass.GetStringProp(sourceADEntry, "legacyExchangeDN", vbCr)
                    _RollBackProps.Push(RollBackProp)
                    Try
                        With sourceADEntry.Properties("legacyExchangeDN")
                            ' Appends "MIGRATED" directly to the existing value with no separator,
                            ' so a value ending in "cn=jdoe" becomes "cn=jdoeMIGRATED".
                            .Value = .Value & "MIGRATED"
                        End With
                        sourceADEntry.CommitChanges()
                        StatusEvent(Selection, "Updated the source account's LegacyExchangeDN value.", True, 1298, Nothing)
                    Catch ex As Exception
                        Me._Exceptions.Add(ex)
                        WarningEvent(Selection, PrjEnums.STR_CouldNotModifyTheSourceAccountsLegacyExchangeDNV, 200)
                    End Try
                End If
            End If
            ' ProtocolSettings is only saved for rollback here; the OWA step below is what may
            ' change it.
            If EllerixADHelperClass.GetStringProp(sourceADEntry, "ProtocolSettings", vbCr) <> "" Then
                Dim RollBackProp As New RollBackProp
                RollBackProp.Owner = FocusObject.Source
                RollBackProp.PropName = "ProtocolSettings"
                RollBackProp.Value = EllerixADHelperClass.GetProp(sourceADEntry, "ProtocolSettings", False)
                _RollBackProps.Push(RollBackProp)
            End If
            If HelperClass.ObtainAppSetting("DoNotModifySourceOWAAccess", HelperClass.AppSettingType.Control, "Control", False, "") = False Then

                ' Fills only the fields of the shared _Ex2003Helper that are still Nothing, so
                ' values set earlier are kept.
                With _Ex2003Helper
                    If ._MigrationPackage Is Nothing Then
                        ._MigrationPackage = _MigrationPackage
                    End If
                    If ._SourceActiveDirectory Is Nothing Then
                        ._SourceActiveDirectory = _MigrationPackage.SourceActiveDirectory
                    End If
                    If ._TargetActiveDirectory Is Nothing Then
                        ._TargetActiveDirectory = _MigrationPackage.TargetActiveDirectory
                    End If
                End With

                ' A False result raises a warning only and adds nothing to _Exceptions.
                If _Ex2003Helper.SetDisableOWA(sourceADEntry, Me._MigrationPackage.MigrationType.SourceExchangeVersion) = False Then
                    WarningEvent(Selection, PrjEnums.STR_CouldDisableOWAAccessForSourceObjectYouMayNeedTo, 822)
                End If
            End If
            If HelperClass.ObtainAppSetting("DoNotHideSourceMailbox", HelperClass.AppSettingType.Control, "Control", False, "") = False Then

                If EllerixADHelperClass.GetProp(sourceADEntry, "msExchHideFromAddressLists", False) IsNot Nothing Then
                    Dim RollBackProp As New RollBackProp
                    RollBackProp.Owner = FocusObject.Source
                    RollBackProp.PropName = "msExchHideFromAddressLists"
                    RollBackProp.Value = EllerixADHelperClass.GetProp(sourceADEntry, "msExchHideFromAddressLists", False)
                    _RollBackProps.Push(RollBackProp)
                    Try
                        ' Keeps the prior hide flag in otherMailbox as "RBHFAL:True" or
                        ' "RBHFAL:False", alongside the rollback stack. A failure here warns but
                        ' is not added to _Exceptions.
                        Ellerix.CommonClasses.LDAP.Common.AddToProp(sourceADEntry, "otherMailbox", "RBHFAL:" & Ellerix.CommonClasses.LDAP.Common.GetBooleanProp(sourceADEntry, "msExchHideFromAddressLists").ToString, True)
                    Catch ex As Exception
                        WarningEvent(Selection, "Failed to preserve the existing 'msExchHideFromAddressLists' value", 200)
                    End Try
                End If
                Dim showInAddressBookValues As String = Ellerix.CommonClasses.LDAP.Common.GetStringProp(sourceADEntry, "showInAddressBook", vbCr)
                If String.IsNullOrEmpty(showInAddressBookValues) = False Then
                    Dim RollBackProp As New RollBackProp
                    RollBackProp.Owner = FocusObject.Source
                    RollBackProp.PropName = "showInAddressBook"
                    RollBackProp.Value = EllerixADHelperClass.GetProp(sourceADEntry, "showInAddressBook", False)
                    _RollBackProps.Push(RollBackProp)
                    Try
                        ' The prior showInAddressBook values are kept in otherMailbox as "RBSIAB:"
                        ' followed by the CR-joined list, before the property is cleared.
                        Ellerix.CommonClasses.LDAP.Common.AddToProp(sourceADEntry, "otherMailbox", "RBSIAB:" & showInAddressBookValues, True)
                    Catch ex As Exception
                        WarningEvent(Selection, "Could not preserve the existing 'showInAddressBook' value", 200)
                    End Try
                    Try
                        ' A failure to clear showInAddressBook is swallowed, and the object is
                        ' still marked hidden below.
                        Ellerix.CommonClasses.LDAP.Common.SetProp(sourceADEntry, "showInAddressBook", Nothing, True)
                    Catch

                    End Try
                End If
                Try
                    SetProp(sourceADEntry, "msExchHideFromAddressLists", True, True)
                Catch ex As Exception
                    _Exceptions.Add(ex)
                    WarningEvent(Selection, PrjEnums.STR_CouldNotSetHideFromAddressBookToTRUEForSourceObj, 822)
                End Try
            End If
            ' Forwarding changes apply only when the target has a source contact. Rollback entries
            ' are pushed even when the properties are empty (altRecipient Nothing,
            ' deliverAndRedirect False), so a rollback can return them to that state.
            If Selection.TargetRecipient.HasSourceContact Then
                If EllerixADHelperClass.GetStringProp(sourceADEntry, "altRecipient", vbCr) <> "" Then
                    Dim RollBackProp As New RollBackProp
                    RollBackProp.Owner = FocusObject.Source
                    RollBackProp.PropName = "altRecipient"
                    RollBackProp.Value = EllerixADHelperClass.GetStringProp(sourceADEntry, "altRecipient", vbCr)
                    _RollBackProps.Push(RollBackProp)
                Else
                    Dim RollBackProp As New RollBackProp
                    RollBackProp.Owner = FocusObject.Source
                    RollBackProp.PropName = "altRecipient"
                    RollBackProp.Value = Nothing
                    _RollBackProps.Push(RollBackProp)
                End If
                If EllerixADHelperClass.GetProp(sourceADEntry, "deliverAndRedirect", False) IsNot Nothing Then
                    Dim RollBackProp As New RollBackProp
                    RollBackProp.Owner = FocusObject.Source
                    RollBackProp.PropName = "deliverAndRedirect"
                    RollBackProp.Value = EllerixADHelperClass.GetProp(sourceADEntry, "deliverAndRedirect", False)
                    _RollBackProps.Push(RollBackProp)
                Else
                    Dim RollBackProp As New RollBackProp
                    RollBackProp.Owner = FocusObject.Source
                    RollBackProp.PropName = "deliverAndRedirect"
                    RollBackProp.Value = False
                    _RollBackProps.Push(RollBackProp)
                End If

                Try


                    ' altRecipient points at the coexistence object's distinguishedName. The
                    ' DeliverMailtoSourceAndTarget option then decides whether mail is also kept
                    ' in the source. If the first SetProp throws, deliverAndRedirect is not set.
                    SetProp(sourceADEntry, "altRecipient", EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "distinguishedName", vbCr), False)
                    SetProp(sourceADEntry, "deliverAndRedirect", _MigrationPackage.UISettings.UICOExistenceSettings.ContactCreationOptions.DeliverMailtoSourceAndTarget, True)

                Catch ex As Exception
                    _Exceptions.Add(ex)
                    WarningEvent(Selection, PrjEnums.STR_CouldNotAlternateRecipientForSourceObjectToItsTa, 827)
                End Try
            End If

            If _MigrationPackage.MigrationType.SourceExchangeVersion <> 5 Then
                ' The hide block above may already have cleared this property; if so, no second
                ' rollback entry is pushed and the Clear below acts on an empty value.
                If EllerixADHelperClass.GetProp(sourceADEntry, "showInAddressBook", False) IsNot Nothing Then
                    If EllerixADHelperClass.GetProp(sourceADEntry, "showInAddressBook", False) IsNot Nothing Then
                        Dim RollBackProp As New RollBackProp
                        RollBackProp.Owner = FocusObject.Source
                        RollBackProp.PropName = "showInAddressBook"
                        RollBackProp.Value = EllerixADHelperClass.GetProp(sourceADEntry, "showInAddressBook", False)
                        _RollBackProps.Push(RollBackProp)
                    End If
                    Try
                        ' Clear removes every value, and CommitChanges writes the empty property
                        ' back to the directory.
                        sourceADEntry.Properties("showInAddressBook").Clear()
                        sourceADEntry.CommitChanges()
                    Catch ex As Exception
                        _Exceptions.Add(ex)
                        WarningEvent(Selection, PrjEnums.STR_CouldNotClearTheShowInAddressBookPropertyForTheS, 827)
                    End Try
                End If
            End If


            Try
                ' CStr(Now()) formats the local date and time in the current culture. The note is
                ' placed in front of any existing info text with no separator, so "Sales" becomes
                ' "Migrated to <version> on <date>Sales".
                Dim migratedNote As String = "Migrated to " & [Enum].GetName(GetType(MigrationType.ExchangeVersion), _MigrationPackage.MigrationType.TargetExchangeVersion) & " on " & CStr(Now())
                ' Rollback stores the prior info text, or Nothing when there was none.
                If EllerixADHelperClass.GetStringProp(sourceADEntry, "info", vbCr) <> "" Then
                    Dim rollbp As New RollBackProp
                    rollbp.Owner = FocusObject.Source
                    rollbp.PropName = "info"
                    rollbp.Value = EllerixADHelperClass.GetStringProp(sourceADEntry, "info", vbCr)
                    _RollBackProps.Push(rollbp)

                    sourceADEntry.Properties("info").Value = migratedNote & EllerixADHelperClass.GetStringProp(sourceADEntry, "info", vbCr)
                Else
                    Dim infoRollBack As New RollBackProp
                    infoRollBack.Owner = FocusObject.Source
                    infoRollBack.PropName = "info"
                    infoRollBack.Value = Nothing
                    _RollBackProps.Push(infoRollBack)

                    sourceADEntry.Properties("info").Value = migratedNote
                End If
                ' A failure in this step is recorded in _Exceptions but raises no warning.
                sourceADEntry.CommitChanges()

            Catch ex As Exception
                _Exceptions.Add(ex)
            End Try


            ' Disabling the Windows account runs only when the UI option asks for it, and it is
            ' the last step.
            If _MigrationPackage.UISettings.UIMigrationOptions.DisableSourceWindowsAccountPostMigration Then
                StatusEvent(Selection, PrjConsts.STR_AttemptingToDisableTheSourceWindowsAccountAsPerU, True, 1388, Nothing)
                Try
                    Dim [error] As String = ""


                    ' Disable_MBE_WindowsAccount reports its failure text through the ByRef
                    ' [error], which becomes the warning message on False.
                    If _Ex2003Helper.Disable_MBE_WindowsAccount(sourceADEntry, [error]) Then

                        If EllerixADHelperClass.GetStringProp(sourceADEntry, "otherMailbox", vbCr) <> "" Then
                            Dim otherM As PropertyValueCollection = sourceADEntry.Properties("otherMailbox")

                            ' ixEOR counts positions while scanning, so when foundEOR is set it
                            ' equals the index of the first "EOR:" entry. For
                            ' ["RBHFAL:False","EOR:FALSE"] it stops at 1, and that entry becomes
                            ' "EOR:TRUE"; with no match, "EOR:TRUE" is appended.
                            Dim ixEOR As Integer = -1
                            Dim foundEOR As Boolean = False
                            For Each otherMStr As String In otherM
                                ixEOR += 1

                                If otherMStr.StartsWith("EOR:") Then
                                    foundEOR = True
                                    Exit For
                                End If
                            Next

                            If ixEOR >= 0 AndAlso foundEOR Then
                                otherM.Item(ixEOR) = "EOR:TRUE"
                            Else
                                otherM.Add("EOR:TRUE")
                            End If

                            sourceADEntry.CommitChanges()
                        Else
                            ' When otherMailbox has no values, the marker is simply added.
                            sourceADEntry.Properties("otherMailbox").Add("EOR:TRUE")
                            sourceADEntry.CommitChanges()
                        End If

                        StatusEvent(Selection, PrjConsts.STR_CompletedSourceAccountDisabling, True, 1412, Nothing)
                    Else
                        WarningEvent(Selection, [error], 200)
                    End If


                Catch ex As Exception
                    _Exceptions.Add(ex)
                    WarningEvent(Selection, PrjEnums.STR_CouldNotDisableSourceWindowsAccoutPerUISettingYo, 827)

                    ' Leaves the method after recording the failure; since this is the last step,
                    ' nothing else is skipped.
                    Return

                End Try
            End If
        End If

    End Sub


#End Region

End Class
