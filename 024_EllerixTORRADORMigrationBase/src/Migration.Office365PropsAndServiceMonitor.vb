' Copies a source user's Active Directory contact attributes onto the matching Office 365 user
' when the target is Exchange Online. A "O365DisplayAttributesDone" flag in a .dat file beside the
' migration package makes the copy run once per package: it is set before the update and cleared
' if the update fails. A delegate lookup searches the target global catalog for objects whose
' cached SOBDBL entry names the source user's legacyExchangeDN. Two service-monitor handlers
' report an error and set CancelMigration when a watched Exchange service leaves the Running
' state.
Imports System.IO
Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.MSOL

Partial Public Class Migration
	Implements IDisposable

#Region "Office 365 Properties Migration Operations"

	'When migrating to office 365, the user properties do not migrate automatically. Therefore we need to set
	'these properties.
	Private Sub DoOffice365DisplayProps(ByVal Selection As MigrationSelection)


		' Both the Exchange Online target and the MigrateDisplayAttributes account option are
		' required; otherwise nothing is read or written.
		If (MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.ExchangeOnline) Then

			If (_MigrationPackage.UISettings.UITargetProperties.ActiveDirectorySettings.AccountOptions.MigrateDisplayAttributes) Then

				' The flag file is the package path with its extension swapped, so "job.xml"
				' beside it becomes "job.dat".
				Using ipm = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
					ipm.GetDatafromFile(False)
					' Check for "O365DisplayAttributesDone"
					If (ipm.HasProp("O365DisplayAttributesDone")) Then
						'Have we already migrated the display attributes? (possibly because a new pst was added in mid migration)
						If (ipm.GetProp("O365DisplayAttributesDone") = True) Then
							'we have already migrated them, skip
							StatusEvent(Selection, "Skipping migration of Active Directory display attributes as they have already been processed.", True, 200, Nothing)
							' Leaving here still disposes ipm through the Using block, so the file
							' is not left open.
							Exit Sub
						Else
							'we have not yet migrated them.. add the entry
							ipm.SetProp("O365DisplayAttributesDone", True)
						End If
					Else
						' A missing flag counts as not yet done, the same as a stored False.
						ipm.SetProp("O365DisplayAttributesDone", True)
					End If
					' The flag is saved before the update below runs; the Catch clears it
					' again if that update fails.
					ipm.WriteDataToFIle()
				End Using

				Try

					' Keys are the target property names and values come from the source LDAP
					' attributes, so "l" fills City, "sn" fills Surname and "co" fills Country.
					Dim DisplayProps As Dictionary(Of String, Object) = New Dictionary(Of String, Object) ' Azure Display Props

					DisplayProps.Add("City", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "l", True)) 'City
					DisplayProps.Add("Department", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "department", True)) 'Departments
					DisplayProps.Add("FaxNumber", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "facsimileTelephoneNumber", True)) 'facsimileTelephoneNumber
					DisplayProps.Add("GivenName", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "givenName", True)) 'givenName
					DisplayProps.Add("Surname", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "sn", True)) 'LastName
					DisplayProps.Add("MobilePhone", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "mobile", True)) 'mobile
					DisplayProps.Add("OfficeLocation", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "physicalDeliveryOfficeName", True)) 'physicalDeliveryOfficeName
					DisplayProps.Add("BusinessPhone", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "telephoneNumber", True)) 'PhoneNumber
					DisplayProps.Add("PostalCode", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "postalCode", True)) 'PostalCode
					DisplayProps.Add("State", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "st", True)) 'State
					DisplayProps.Add("StreetAddress", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "streetAddress", True)) 'StreetAddress
					DisplayProps.Add("JobTitle", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "title", True)) 'Title
					DisplayProps.Add("Country", GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "co", True)) 'Country


					' The user principal name is read from the existing "MsolUserData" entry, so
					' that entry must already hold an object exposing UserPrincipalName; the
					' call's return value then replaces the entry.
					Selection.TargetRecipient.AdditionalProperties("MsolUserData") = Ellerix365Proxy.SetMsolUser(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, Selection.TargetRecipient.AdditionalProperties("MsolUserData").UserPrincipalName, DisplayProps, True)
					StatusEvent(Selection, STR_CompletedMigrationOfActiveDirectroyDisplayAttrib, True, 200, Nothing)

				Catch ex As Exception
					' The file is reopened and reread before the flag is set back to False, so a
					' later run of this package will try the attribute update again.
					ErrorEvent(Selection, "One or more Active Directory display attributes failed to migrate", ex, True)
					Using ipm = New Ellerix.TORRADORCommon.FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
						ipm.GetDatafromFile(False)
						ipm.SetProp("O365DisplayAttributesDone", False)
						ipm.WriteDataToFIle()
					End Using
				End Try

			End If

		End If

	End Sub

#End Region

	''' <summary>
	''' Returns the distinguished names of target objects that list the source user's
	''' legacyExchangeDN under SOBDBL; a source without legacyExchangeDN yields an empty list.
	''' </summary>
	Private Function FindMigratedDelegates(ByVal selection As MigrationSelection) As List(Of String)
		Dim Delegates As New List(Of String)

		Dim OldLegDN As String = Common.GetStringProp(selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)

		If OldLegDN.Length > 0 Then

			'strip off the "MIGRATED"
			If OldLegDN.EndsWith("MIGRATED") Then
				' IndexOf finds the first "MIGRATED", so "/o=Org/cn=jsmithMIGRATED" becomes
				' "/o=Org/cn=jsmith", but an earlier occurrence would cut the text there instead.
				OldLegDN = OldLegDN.Remove(OldLegDN.IndexOf("MIGRATED"))
			End If

			' Backslash is escaped first so the backslashes added by the later replacements are
			' not escaped again; "a(b)" becomes "a\28b\29".
			Dim EscapedLegDN As String = OldLegDN.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
			' With the example value the filter reads
			' "(<SobdBlCacheProp>=SOBDBL:/o=Org/cn=jsmith)", an exact match with no wildcards.
			Dim Filter As String = String.Format("({0}=SOBDBL:{1})", SobdBlCacheProp, EscapedLegDN)
			Dim PropertiesToLoad() As String = {"distinguishedName"}

			' The search starts at the first global catalog root of the target domain controller
			' and covers the whole subtree below it.
			Dim StartContainer As DirectoryEntry = _MigrationPackage.TargetEnvironment.DomainController.GetFirstGcSearchRoot

			Using ds As DirectorySearcher = Common.CreateDirectorySearcher(False, StartContainer, SearchScope.Subtree, Filter, PropertiesToLoad)
				Using res As SearchResultCollection = ds.FindAll
					For Each SR As SearchResult In res

						Delegates.Add(Common.GetSRStringProp(SR, "distinguishedName", vbCr, False))


					Next
				End Using
			End Using
		End If

		Return Delegates

	End Function

	''' <summary>
	''' Any status other than Running, including a restart, is treated as fatal because the MAPI
	''' session no longer holds.
	''' </summary>
	Private Sub _TargetCASSvrMonitor_ServiceStatusChanged(ByVal ServiceName As String, ByVal OnHost As String, ByVal Status As EllerixADHelperClass.EllerixADHelper.ServiceWatcher.ServiceStatus) Handles _TargetCASSvrMonitor.ServiceStatusChanged

		If Status <> EllerixADHelperClass.EllerixADHelper.ServiceWatcher.ServiceStatus.Running Then

			' The error is always raised against the first migration selection, whichever user was
			' being processed.
			ErrorEvent(_MigrationPackage.MigrationSelections(0), "The MSExchangeRPC (Microsoft Exchange RPC Client Access) service on CAS server " & OnHost & " has been restarted or stopped during migration operations. This has caused the MAPI session to become invalid and this user will stop processing to prevent data loss. Please check the application event log on the server to see details as to why this occurred.", Nothing, True)
			CancelMigration = True
		End If
	End Sub

	''' <summary>
	''' Works like the CAS handler but watches the information store service on the target Exchange
	''' server.
	''' </summary>
	Private Sub _TargetExSvrMonitor_ServiceStatusChanged(ByVal ServiceName As String, ByVal OnHost As String, ByVal Status As EllerixADHelperClass.EllerixADHelper.ServiceWatcher.ServiceStatus) Handles _TargetExSvrMonitor.ServiceStatusChanged

		If Status <> EllerixADHelperClass.EllerixADHelper.ServiceWatcher.ServiceStatus.Running Then
			'this means that the exchange service has stopped
			ErrorEvent(_MigrationPackage.MigrationSelections(0), "The MSExchangeIS (Microsoft Exchange Information Store) service on server " & OnHost & " has been restarted or stopped during migration operations. This has caused the MAPI session to become invalid and this user will stop processing to prevent data loss. Please check the application event log on the server to see details as to why this occurred.", Nothing, True)
			CancelMigration = True
		End If
	End Sub

End Class
