' These members of the partial Migration class gather the settings and directory values that a
' recipient migration needs from the migration package and from a settings store reached through
' the target domain controller. They cover the enterprise log location, looking up a target
' database by distinguished name, X500 proxy addresses built from legacyExchangeDN values, the
' source mailbox rights and the link attribute. The two DoMigration_ address methods only append
' to the AdditionalAddresses list the caller passes in. Outcomes are reported through StatusEvent,
' ErrorEvent and WarningEvent, and most failures are caught so that they yield defaults, Nothing
' or an empty string.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.exchLangs
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.Text

Partial Public Class Migration
    Implements System.IDisposable

    ''' <summary>
    ''' Fills _EnterpriseLogsPath and _UseEnterpriseLogsPath from the settings store; with no target
    ''' domain controller name, or on any exception, it returns and leaves both fields with whatever
    ''' values they already had.
    ''' </summary>
    Private Sub LoadEnterpriseWideSettings()
        Try
            ' The null-conditional chain treats a missing TargetEnvironment or DomainController
            ' the same as an empty name, so none of the members used below are Nothing once past
            ' this check.
            If String.IsNullOrEmpty(_MigrationPackage.TargetEnvironment?.DomainController?.DomainControllerName) Then
                Exit Sub
            End If

            Using S As New CommonClasses.SolutionSettingsManager.SolutionSettings(_MigrationPackage.TargetEnvironment.DomainController.DomainControllerName, _MigrationPackage.TargetEnvironment.DomainController.LdapPort, _MigrationPackage.TargetEnvironment.DomainController.UserName, _MigrationPackage.TargetEnvironment.DomainController.Domain, _MigrationPackage.TargetEnvironment.DomainController.Password)

                ' The product key is the ProductName from the running executable's version info,
                ' so which settings are read depends on the host process; a product entry that is
                ' not a DirObjectBase makes DirectCast throw, which the outer Catch absorbs.
                With DirectCast(S.Products.Product(Diagnostics.Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName), CommonClasses.SolutionSettingsManager.SolutionSettings.DirObjectBase).Settings
                    If Not .Equals(Nothing) Then
                        If .ContainsKey("ConsolidatedLogsLocation") Then
                            ' A missing key falls back to an empty path rather than keeping a
                            ' previous value.
                            _EnterpriseLogsPath = .Value("ConsolidatedLogsLocation")
                        Else
                            _EnterpriseLogsPath = String.Empty
                        End If
                        If .ContainsKey("ConsolidatedLogsEnabled") Then
                            ' The stored value is converted to Boolean implicitly, so "True" gives
                            ' True; a value that cannot convert throws, leaving the path already
                            ' set above but the flag at its earlier value.
                            _UseEnterpriseLogsPath = .Value("ConsolidatedLogsEnabled")
                        Else
                            _UseEnterpriseLogsPath = False
                        End If
                    End If
                End With
            End Using
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the first target database whose distinguished name matches StoreDN ignoring case, or
    ''' Nothing when there is no list or no match; exceptions are not caught, so a Nothing StoreDN
    ''' or DistinguishedName reaches the caller.
    ''' </summary>
    Private Function FindMailboxStoreObject(ByVal StoreDN As String) As EXStore

        Dim Result As EXStore = Nothing

        'On the A2O/Upgrade scenario, the target database list can be missing. If the Exchange
        'Target Databases list is Nothing, the Result stays Nothing.
        If _MigrationPackage.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases IsNot Nothing Then

            For Each MBStore In _MigrationPackage.TargetEnvironment.ExchangeOrgInfo.ExchangeTargetDatabases
                ' Both sides are lowered, so "CN=DB01,CN=Databases" matches
                ' "cn=db01,cn=databases".
                If MBStore.DistinguishedName.ToLower = StoreDN.ToString.ToLower Then
                    Result = MBStore
                    Exit For
                End If
            Next

        End If


        Return Result

    End Function

    ''' <summary>
    ''' The purpose of this function is to add any existing LegacyExchangeDN values that are on the target to the Proxy address collection
    ''' </summary>
    Private Sub DoMigration_PreserveOriginalLegacyExchangeDN(ByVal Selection As MigrationSelection, ByVal AdditionalAddresses As List(Of String))

        ' Runs only for migrations between organizations, with the preserve option on and a
        ' non-empty TargetLegacyExchangeDN on the selection.
        If _MigrationPackage.MigrationType.IntraOrgMigration = False Then
            If _MigrationPackage.UISettings.UIMigrationOptions.PreserveExchangeDNonTargetObject Then
                If String.IsNullOrEmpty(Selection.TargetRecipient.TargetLegacyExchangeDN) = False Then
                    Dim OrigTargetLegDN As String = String.Empty
                    ' Office 365 targets take the value already stored on the selection; other
                    ' targets read legacyExchangeDN live from the target's directory object.
                    If MigrationPackage.IsOffice365BasedTarget() = True Then
                        OrigTargetLegDN = Selection.TargetRecipient.TargetLegacyExchangeDN
                    Else
                        OrigTargetLegDN = GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "LegacyExchangeDN", True)
                    End If

                    If String.IsNullOrEmpty(OrigTargetLegDN) = False Then
                        ' The stored TargetLegacyExchangeDN is added only when it differs from the
                        ' value just read, ignoring case; for example, reading "/o=Org/cn=A"
                        ' against a stored "/o=Org/cn=B" appends "x500:/o=Org/cn=B" to
                        ' AdditionalAddresses.
                        If String.Equals(OrigTargetLegDN, Selection.TargetRecipient.TargetLegacyExchangeDN, StringComparison.OrdinalIgnoreCase) = False Then
                            AdditionalAddresses.Add("x500:" & Selection.TargetRecipient.TargetLegacyExchangeDN)
                            Me.StatusEvent(Selection, "Original LegacyExchangeDN of target account, " & _
                                           Selection.TargetRecipient.TargetLegacyExchangeDN & _
                                           vbCrLf & "will be added to the target's Email Addresses collection.", False, 599, Nothing)
                        Else
                            Me.StatusEvent(Selection, "Preservation of existing LegacyExchangeDN will be skipped because the value did not change.", False, 3599, Nothing)
                        End If
                    Else
                        ' Reached when the read value is empty, so no address is added and only a
                        ' status message with code 200 is raised.
                        Me.StatusEvent(Selection, "Configuration setting was set to preserve the existing target LegacyExchangeDN, however the target account either did not have one, or was unavailable at the time.", True, 200, Nothing)
                    End If
                Else
                    'nothing was passed to the function, therefore there is nothing to do.
                    Dim OrigTargetLegDN As String = GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "LegacyExchangeDN", True)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends the source recipient's legacyExchangeDN as an X500 address, working it out first if
    ''' needed; a value that cannot be found raises ErrorEvent, and any exception becomes warning
    ''' 5543 instead of ending the migration.
    ''' </summary>
    Private Sub DoMigration_AddSourceX500ToTarget(ByVal Selection As MigrationSelection, ByVal AdditionalAddresses As List(Of String))

        'Add the source object's legacyexchangeDN to the target object's proxyaddresses list
        Try
            'Try to find LegacyExchangeDN directly from the object. 
            If Selection.SourceRecipient.LegacyExchangeDN = String.Empty Then
                ' Sources that are plain Active Directory get an X500-style value built from their
                ' distinguishedName through DNtoX500; other sources read the legacyExchangeDN
                ' attribute itself.
                If _MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.ActiveDirectory Then
                    ' The looked-up value is written back onto SourceRecipient, so later calls
                    ' find it set and skip the lookup.
                    Selection.SourceRecipient.LegacyExchangeDN = DNtoX500(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", True))
                Else
                    Selection.SourceRecipient.LegacyExchangeDN = GetProp(Selection.SourceRecipient.CurrentDirectoryObject, EnumAndConstant.Prop_LegacyExchangeDN, True)
                End If
            End If
            ' VB string comparison treats Nothing as equal to String.Empty, so a lookup that
            ' returned Nothing still goes to the error branch.
            If Selection.SourceRecipient.LegacyExchangeDN <> String.Empty Then
                ' The prefix is added only when the value does not already start with "x500:" in
                ' any case; "/o=Src/cn=jdoe" becomes "x500:/o=Src/cn=jdoe", while
                ' "X500:/o=Src/cn=jdoe" is added unchanged.
                AdditionalAddresses.Add(IIf(Selection.SourceRecipient.LegacyExchangeDN.ToLower.StartsWith("x500:"), "", "x500:") & Selection.SourceRecipient.LegacyExchangeDN)
            Else
                ErrorEvent(Selection, STR_TheSourceLegacyExchangeDNCouldNotBeSetAsAnX500Ad, New Exception(STR_LegacyExchangeDNNotFoundOnSourceMailbox), False)
            End If
        Catch ex As Exception
            WarningEvent("A problem was encountered when trying to add the source object's legacyexchangeDN to the target object's proxyaddresses list: " & vbCrLf & ex.ToString, 5543)
        End Try

    End Sub

    ''' <summary>
    ''' Gets the access control list from the source exchange 2003 mailbox.  
    ''' </summary>
    Private Function DoMigration_GetSourceRights(ByVal Selection As MigrationSelection, Optional ByVal AdditionalDomainInfoForResolve As DomainObjects.EllerixDomainController = Nothing) As Exchange2003.RightsMigration

        ' Active Directory sources skip rights collection and get Nothing; other sources return
        ' the RightsMigration built below.
        If _MigrationPackage.MigrationType.SourceExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.ActiveDirectory Then
            Dim CurrentRightsObj As Exchange2003.RightsMigration = Nothing
            Try
                If MigrationPackage.CurrentMigrationScenario = EnumAndConstant.MigrationScenario.Coexistance Then
                    ' In coexistence the rights are read from the target's coexistence object, yet
                    ' the source domain credentials are still used.
                    CurrentRightsObj = New Exchange2003.RightsMigration(Selection.TargetRecipient.CurrentCoexistanceObject,
                                                                        _MigrationPackage.SourceEnvironment.DomainController.UserName,
                                                                        _MigrationPackage.SourceEnvironment.DomainController.Password,
                                                                        _MigrationPackage.SourceEnvironment.DomainController.Domain, True, AdditionalDomainInfoForResolve)
                Else
                    CurrentRightsObj = New Exchange2003.RightsMigration(Selection.SourceRecipient.CurrentDirectoryObject,
                                                                                       _MigrationPackage.SourceEnvironment.DomainController.UserName,
                                                                                       _MigrationPackage.SourceEnvironment.DomainController.Password,
                                                                                       _MigrationPackage.SourceEnvironment.DomainController.Domain, True, AdditionalDomainInfoForResolve)
                End If
                ' Only the logging is guarded here, so a failure while listing rights is ignored
                ' and the collected object is still returned.
                Try
                    If CurrentRightsObj IsNot Nothing Then
                        ' The Count is converted to Boolean, so any non-zero count lists the
                        ' entries and zero takes the "no rights" branch.
                        If CurrentRightsObj.SourceRights.Count Then
                            Dim rightsList As New StringBuilder()
                            rightsList.AppendLine(vbTab & "User Name" & vbTab & "Access right")
                            For Each Right As Ellerix.Exchange2003.MailboxAccessControlEntry In CurrentRightsObj.SourceRights
                                rightsList.AppendLine(vbTab & Right.Trustee & vbTab & Right.AccessMask.ToString)
                            Next
                            ' The {0} placeholder is vbCrLf used twice, which puts a blank line
                            ' between the heading and the tab-separated Trustee and AccessMask
                            ' table.
                            StatusEvent(Selection, String.Format("The source objects non-inherited mailbox rights have been collected as follows:{0}{0}{1}", vbCrLf, rightsList.ToString), False, 6969, Nothing)
                            rightsList = Nothing
                        Else
                            StatusEvent(Selection, "The source object did not contain any non-inherited mailbox rights.", False, 6969, Nothing)
                        End If
                    End If
                Catch
                End Try
            Catch ex As Exception
                ' If the constructor throws, CurrentRightsObj is still Nothing, so the caller gets
                ' Nothing after this error is reported.
                ErrorEvent(Selection, "Could not collect mailbox access rights on source object", ex, False)
            End Try
            Return CurrentRightsObj
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Gets the Link Attribute for Linked Mailbox based on the migration type.  
    ''' </summary>
    ''' <returns>Returns the link attribute</returns>
    Private Function DoGetGlobalLinkAttribute() As String
        ' Returns the link attribute name, or "" for Active Directory sources, when there is no
        ' target domain controller name, or after any caught failure.
        If _MigrationPackage.MigrationType.SourceExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.ActiveDirectory Then
            If String.IsNullOrEmpty(_MigrationPackage.TargetEnvironment.DomainController?.DomainControllerName) = False Then
                'this part gets the default link attribute from SSP
                If Not _MigrationPackage.IsOffice365BasedTarget Then
                    Try
                        Using S As New CommonClasses.SolutionSettingsManager.SolutionSettings(_MigrationPackage.TargetEnvironment.DomainController.DomainControllerName, _MigrationPackage.TargetEnvironment.DomainController.LdapPort, _MigrationPackage.TargetEnvironment.DomainController.UserName, _MigrationPackage.TargetEnvironment.DomainController.Domain, _MigrationPackage.TargetEnvironment.DomainController.Password)

                            ' Targets that are not Office 365 read the "LinkAttribute" setting
                            ' from the fixed product entry; if the key is missing, control falls
                            ' through to the final empty return.
                            With DirectCast(S.Products.Product("Ellerix Collaboration Suite"), CommonClasses.SolutionSettingsManager.SolutionSettings.DirObjectBase).Settings
                                If Not .Equals(Nothing) Then
                                    If .ContainsKey("LinkAttribute") Then
                                        Return .Value("LinkAttribute")
                                    End If
                                End If
                            End With
                        End Using
                    Catch ex As Exception

                    End Try
                Else
                    Try
                        'Start by checking if this doesn't already exist in the COL.
                        If Ellerix365Proxy IsNot Nothing Then
                            Dim targetCalAccount As MSOL.MsolUser = Ellerix365Proxy.FindMsolUser(_MigrationPackage.TargetOffice365Info.Office365UserName, _MigrationPackage.TargetOffice365Info.Office365Password, EnumAndConstant.Office365LinkAttributeUserDisplay)
                            ' The matched account must carry the expected display name and a
                            ' Department starting with "LinkAttribute:"; for example,
                            ' "LinkAttribute:extensionAttribute10" yields "extensionAttribute10".
                            If targetCalAccount IsNot Nothing AndAlso targetCalAccount.DisplayName = EnumAndConstant.Office365LinkAttributeUserDisplay AndAlso targetCalAccount.Department.StartsWith("LinkAttribute:") Then
                                ' The stripped value is also stored on _CurrentSelection's target
                                ' recipient under "MSOLCALinkAttribute", so _CurrentSelection must
                                ' be set before this call; otherwise the exception is caught and
                                ' "" is returned.
                                If _CurrentSelection.TargetRecipient.AdditionalProperties.ContainsKey("MSOLCALinkAttribute") Then
                                    _CurrentSelection.TargetRecipient.AdditionalProperties("MSOLCALinkAttribute") = targetCalAccount.Department.Replace("LinkAttribute:", "")
                                Else
                                    _CurrentSelection.TargetRecipient.AdditionalProperties.Add("MSOLCALinkAttribute", targetCalAccount.Department.Replace("LinkAttribute:", ""))
                                End If
                                Return targetCalAccount.Department.Replace("LinkAttribute:", "")
                            End If
                        Else
                            ' Without the proxy, the value comes from GetAdditionalData, and its
                            ' stored value is not checked against the account.
                            Return GetAdditionalData(EnumAndConstant.Office365AdditionalInfo.MsolCalendarAccountLinkAttribute)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
        Return ""


    End Function

    ''' <summary>
    ''' Makes sure the named property is in the DirectoryEntry's cache by fetching just that
    ''' attribute when it is absent; if that fails, it tries a full cache refresh, and a failure
    ''' there is ignored.
    ''' </summary>
    Private Shared Sub DoRefreshProp(ByVal De As DirectoryEntry, ByVal propname As String)
        Try
            If De.Properties.Contains(propname) = False Then
                ' Passing the single name asks the directory for that attribute only, rather than
                ' reloading every default attribute.
                De.RefreshCache(New String() {propname})
            End If
        Catch ex As Exception
            Try
                De.RefreshCache()
            Catch ex2 As Exception

            End Try

        End Try
    End Sub
End Class
