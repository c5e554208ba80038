' Carries out the directory-side steps of an intra-organization mailbox move for a
' MigrationSelection, along with related Send-As and delegate handling. The GUID flip copies four
' Exchange type attributes from the target (placeholder) object onto the source. It then exchanges
' msExchMailboxGuid, homeMDB, homeMTA and msExchHomeServerName between the two objects, pushing
' each prior value onto the shared _RollBackProps before each write so a rollback can restore it.
' The swapped values go into a .dat file beside the migration package, and for matching target
' Exchange versions the flip waits and then applies mailbox permissions through _Exchange10Helper.
' Send-As rules are copied to the target or cached, and Office 365 targets get a delegate marker.
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Ellerix.TORRADORCommon.WMI
Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Collections
Imports System.IO
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Net.Mail
Imports System.Text.UTF8Encoding
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Linq
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EXTENSIONS
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Ellerix.TORRADORCommon.HelperClass
Imports Microsoft.Win32
Imports Ellerix.TORRADORCommon.CryptoHelper
Imports Ellerix.TORRADORSchema
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.Exchange
Imports Ellerix.TORRADORCommon.LDAP
Imports Ellerix.TORRADORCommon.WMI.Common
Imports Ellerix.TORRADORCommon.DataJuggler
Imports Ellerix.CommonClasses.WMI
Imports Ellerix.CommonClasses.Exchange
Imports System.DirectoryServices.Protocols
Imports System.Threading.Thread
Imports Ellerix.CommonClasses.DataJuggler
Imports Ellerix.CommonClasses.Mapi
Imports Ellerix.CommonClasses
Imports Ellerix.TORRADORCommon.DomainObjects.Migration
Imports System.Net.NetworkInformation
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports Ellerix.CommonClasses.LDAP
Imports System.Net.Sockets
Imports Ellerix.TORRADORCommon.WPSA
Imports Ellerix.MSOL
Partial Public Class Migration
    Implements IDisposable

    ''' <summary>
    ''' Order matters here. The four type attributes are copied before any GUID or home attribute
    ''' changes, and a failure in any of those copies is rethrown, so the swap never starts unless
    ''' each copy succeeds or is skipped because the target lacks the attribute. The swap writes
    ''' themselves are not wrapped in Try. If one throws part way, the earlier writes stay in place,
    ''' and their old values are already on _RollBackProps.
    ''' </summary>
    Private Sub DoIntraOrgMailboxGUIDFlip(ByVal Selection As MigrationSelection)
        'Create rollback properties for msExchVersion,msExchRecipientTypeDetails,
        'msExchRecipientDisplayType,msExchRBACPolicyLink if they do not exist - in case we
        'fail to set on the source object and need to run the rollback - these attributes
        'do not resolve correctly if they are in a non-standard state.

        'Get the current value of the Mailbox GUID
        Dim SourceMailboxGUID As Guid = New Guid(EllerixADHelperClass.GetBinaryProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchMailboxGuid", True))
        ' Assigned only after the target's cache has been refreshed below.
        Dim TargetMailboxGUID As Guid
        'Attempt to reload the DE cache - we've seen time where our GUID blue print fails and is unable to be read other than when hitting refresh
        Try
            ' Reloads the target's cached attributes from the directory before msExchMailboxGuid
            ' is read. Any failure is ignored, and the read below then uses whatever is already
            ' cached.
            Selection.TargetRecipient.CurrentDirectoryObject.RefreshCache()
        Catch ex As Exception

        End Try
        ' The Guid constructor needs exactly 16 bytes and throws otherwise. At this point nothing
        ' has been written to either object yet.
        TargetMailboxGUID = New Guid(EllerixADHelperClass.GetBinaryProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchMailboxGuid", True))


        'Get the current value of HomeDB, HomeMTA and msExchHomeServerName for both disabled users
        Dim SourceHomeMDB As String = EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "homeMDB", vbCr)
        ' The home values are captured from both objects before either one is changed, so each
        ' object can later receive the other's original value.
        Dim TargetHomeMDB As String = EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "homeMDB", vbCr)

        Dim SourceHomeMTA As String = EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "homeMTA", vbCr)
        Dim TargetHomeMTA As String = EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "homeMTA", vbCr)

        Dim SourcemsExchHomeServerName As String = EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchHomeServerName", vbCr)
        Dim TargetmsExchHomeServerName As String = EllerixADHelperClass.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchHomeServerName", vbCr)

#Region "msExchVersion Rollback prop checks"
        Try
            ' DoRefreshProp runs on the target before the Contains test. If the target has no
            ' msExchVersion, the source is left untouched and no rollback entry is pushed.
            DoRefreshProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchVersion")
            If Selection.TargetRecipient.CurrentDirectoryObject.Properties.Contains("msExchVersion") Then
                If Selection.SourceRecipient.CurrentDirectoryObject.Properties.Contains("msExchVersion") Then
                    ' The rollback entry holds the source's present value, or Nothing when the
                    ' source lacks the attribute, so a rollback can either restore the value or
                    ' clear it.
                    _RollBackProps.Push(New RollBackProp("msExchVersion", EllerixADHelperClass.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchVersion", False), Migration.FocusObject.Source))
                Else
                    _RollBackProps.Push(New RollBackProp("msExchVersion", Nothing, Migration.FocusObject.Source))
                End If
                ' The target's value overwrites the source's value.
                EllerixADHelperClass.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchVersion", EllerixADHelperClass.GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchVersion", False), True)
            End If
        Catch ex As Exception
            ' Any failure in this block is wrapped and rethrown, which stops the flip before the
            ' mailbox GUID swap begins.
            Throw New Exception("Error setting property msExchVersion required for IntraOrg migrations", ex)
        End Try
        Try
            ' Same pattern as msExchVersion: refresh the target, record the source's old value or
            ' Nothing, then copy the target's value onto the source.
            DoRefreshProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchRecipientTypeDetails")
            If Selection.TargetRecipient.CurrentDirectoryObject.Properties.Contains("msExchRecipientTypeDetails") Then
                If Selection.SourceRecipient.CurrentDirectoryObject.Properties.Contains("msExchRecipientTypeDetails") Then
                    _RollBackProps.Push(New RollBackProp("msExchRecipientTypeDetails", EllerixADHelperClass.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRecipientTypeDetails", False), Migration.FocusObject.Source))
                Else
                    _RollBackProps.Push(New RollBackProp("msExchRecipientTypeDetails", Nothing, Migration.FocusObject.Source))
                End If
                EllerixADHelperClass.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRecipientTypeDetails", EllerixADHelperClass.GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchRecipientTypeDetails", False), True)
            End If
        Catch ex As Exception
            Throw New Exception("Error setting property msExchRecipientTypeDetails required for IntraOrg migrations", ex)
        End Try
        Try
            ' Same refresh, record and copy pattern, applied to msExchRecipientDisplayType.
            DoRefreshProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchRecipientDisplayType")
            If Selection.TargetRecipient.CurrentDirectoryObject.Properties.Contains("msExchRecipientDisplayType") Then
                If Selection.SourceRecipient.CurrentDirectoryObject.Properties.Contains("msExchRecipientDisplayType") Then
                    _RollBackProps.Push(New RollBackProp("msExchRecipientDisplayType", EllerixADHelperClass.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRecipientDisplayType", False), Migration.FocusObject.Source))
                Else
                    _RollBackProps.Push(New RollBackProp("msExchRecipientDisplayType", Nothing, Migration.FocusObject.Source))
                End If
                EllerixADHelperClass.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRecipientDisplayType", EllerixADHelperClass.GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchRecipientDisplayType", False), True)
            End If
        Catch ex As Exception
            Throw New Exception("Error setting property msExchRecipientDisplayType required for IntraOrg migrations", ex)
        End Try
        Try
            ' Same refresh, record and copy pattern, applied to msExchRBACPolicyLink, which is the
            ' last attribute copied before the swap.
            DoRefreshProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchRBACPolicyLink")
            If Selection.TargetRecipient.CurrentDirectoryObject.Properties.Contains("msExchRBACPolicyLink") Then
                If Selection.SourceRecipient.CurrentDirectoryObject.Properties.Contains("msExchRBACPolicyLink") Then
                    _RollBackProps.Push(New RollBackProp("msExchRBACPolicyLink", EllerixADHelperClass.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRBACPolicyLink", False), Migration.FocusObject.Source))
                Else
                    _RollBackProps.Push(New RollBackProp("msExchRBACPolicyLink", Nothing, Migration.FocusObject.Source))
                End If
                EllerixADHelperClass.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchRBACPolicyLink", EllerixADHelperClass.GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchRBACPolicyLink", False), True)
            End If
        Catch ex As Exception
            Throw New Exception("Error setting property msExchRBACPolicyLink required for IntraOrg migrations", ex)
        End Try
#End Region

        'Log the start of the msExchMailboxGuid Swap
        StatusEvent(Selection, "Starting msExchMailboxGuid swap from placeholder account to source mailbox. Once complete, this change will not take effect until at least " & (Date.Now.Add(New TimeSpan(0, 4, 30)).ToLocalTime.ToString & ". Also, the Outlook client will need to be restated."), True, "5521", Nothing)


        'Set the new GUID for the source object
        _RollBackProps.Push(New RollBackProp("msExchMailboxGuid", SourceMailboxGUID.ToByteArray, Migration.FocusObject.Source))
        ' The source's original GUID was pushed just above, and the source now takes the
        ' placeholder's GUID. For example, if the source held G1 and the target held G2,
        ' afterwards the source holds G2 and the target holds G1. The rollback entries are G1 for
        ' the source and G2 for the target.
        Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchMailboxGuid", TargetMailboxGUID.ToByteArray, True)

        'Set the new GUID for the placeholder object
        _RollBackProps.Push(New RollBackProp("msExchMailboxGuid", TargetMailboxGUID.ToByteArray, Migration.FocusObject.Target))
        ' The target takes the source's original GUID, which completes the exchange.
        Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchMailboxGuid", SourceMailboxGUID.ToByteArray, True)

        'Move over values for 
        'homeMDB
        _RollBackProps.Push(New RollBackProp("homeMDB", SourceHomeMDB, Migration.FocusObject.Source))
        ' homeMDB, homeMTA and msExchHomeServerName follow the same exchange: push the object's
        ' captured value, then write the other object's captured value.
        Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "homeMDB", TargetHomeMDB, True)

        _RollBackProps.Push(New RollBackProp("homeMDB", TargetHomeMDB, Migration.FocusObject.Target))
        Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "homeMDB", SourceHomeMDB, True)

        'homeMTA
        _RollBackProps.Push(New RollBackProp("homeMTA", SourceHomeMTA, Migration.FocusObject.Source))
        Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "homeMTA", TargetHomeMTA, True)

        _RollBackProps.Push(New RollBackProp("homeMTA", TargetHomeMTA, Migration.FocusObject.Target))
        Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "homeMTA", SourceHomeMTA, True)

        'msExchHomeServerName
        _RollBackProps.Push(New RollBackProp("msExchHomeServerName", SourcemsExchHomeServerName, Migration.FocusObject.Source))
        Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchHomeServerName", TargetmsExchHomeServerName, True)

        _RollBackProps.Push(New RollBackProp("msExchHomeServerName", TargetmsExchHomeServerName, Migration.FocusObject.Target))
        Ellerix.CommonClasses.LDAP.Common.SetProp(Selection.TargetRecipient.CurrentDirectoryObject, "msExchHomeServerName", SourcemsExchHomeServerName, True)

        StatusEvent(Selection, "Completed msExchMailboxGuid swap from placeholder account to source mailbox.", True, 8121, Nothing)

        Try
            ' The source's cache is refreshed after the swap writes, before proxyAddresses is
            ' appended to. A refresh failure is ignored.
            Selection.SourceRecipient.CurrentDirectoryObject.RefreshCache()
        Catch ex As Exception

        End Try
        'Add the BLIntraPH: Proxy to the source object - so we can remove the proxy altogether from the target 
        'and place it on the source *AFTER* verifying the source object
        'has processed and the in the host environment
        Try
            ' The value is BLIntraPH: followed by the target object's GUID in the
            ' backslash-escaped byte form from ConvertGuidToOctectString. This is the same form
            ' used in the objectGuid filter of DoesBackupCoExistenceObjectStillExistInSource.
            Selection.SourceRecipient.CurrentDirectoryObject.Properties("proxyAddresses").Add("BLIntraPH:" & ConvertGuidToOctectString(Selection.TargetRecipient.CurrentDirectoryObject.Guid.ToString))
            Selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
        Catch ex As Exception
            ' A failure here only logs a warning that includes the value to add by hand. The flip
            ' continues.
            WarningEvent("Could not write the Intra-Org placeholder GUID to the source object. Please add the value " & ConvertGuidToOctectString(Selection.TargetRecipient.CurrentDirectoryObject.Guid.ToString()) & " to the source users () attribute", 5654)
        End Try

        'Capture Datetime for logging in the transcipt
        Dim MigCompleteDATE As DateTime = System.DateTime.Now
        ' The .dat path is the package path with its extension changed to .dat. The file is read
        ' before the new keys are set and written.
        Using FilePropsObj As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
            FilePropsObj.GetDatafromFile(False)
            FilePropsObj.SetProp("IntraOrgGUIDSwaped", True)
            FilePropsObj.SetProp("IntraOrgGUIDSwaped_Time", MigCompleteDATE)
            ' Both mailbox GUIDs are stored as their 16-byte arrays rather than as strings.
            FilePropsObj.SetProp("SourceMailboxGUID", SourceMailboxGUID.ToByteArray)
            FilePropsObj.SetProp("TargetMailboxGUID", TargetMailboxGUID.ToByteArray)

            FilePropsObj.SetProp("SourceHomeMDB", SourceHomeMDB)
            FilePropsObj.SetProp("TargetHomeMDB", TargetHomeMDB)

            FilePropsObj.SetProp("SourceHomeMTA", SourceHomeMTA)
            FilePropsObj.SetProp("TargetHomeMTA", TargetHomeMTA)

            FilePropsObj.SetProp("SourcemsExchHomeServerName", SourcemsExchHomeServerName)
            FilePropsObj.SetProp("TargetmsExchHomeServerName", TargetmsExchHomeServerName)

            FilePropsObj.WriteDataToFIle()
        End Using

        'Wait the set period of time if the target server is Exchange 2010 or later to allow for AD replication
        If System.Text.RegularExpressions.Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
            ' This block is reached only when the target version's name ends in 2010, 2013, 2016
            ' or 2019, matching the regex 201[0369]$. Exchange365, for example, does not match,
            ' and for such targets the method ends after writing the .dat file.
            StatusEvent(Selection, "The Mailbox GUID's have just been swapped at " & MigCompleteDATE.ToString & " and this process can take up to 4 Min to take effect. Waiting for directory to replicate and completing the migration process.", True, 97754, Nothing)

            ' The wait length comes from the IntraOrgWaitTimeAfterMailboxGUIDSwap application
            ' setting, not from a constant.
            Thread.Sleep(HelperClass.ObtainAppSetting("IntraOrgWaitTimeAfterMailboxGUIDSwap", HelperClass.AppSettingType.General, "Control", False, ""))

            Dim ErrorMsg As String = String.Empty

            ' The .dat file is read again to get NTSID, a key this method never writes itself.
            If _MigrationPackage.MigrationType.IntraOrgMigration Then
                Using FilePropsObj As New FileProps(Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    FilePropsObj.GetDatafromFile(False)

                    ' If there is no NTSID, an exception is thrown at the else branch. By then the
                    ' swap above has already been committed.
                    If FilePropsObj.HasProp("NTSID") Then
                        ' The SID from the file is granted full access and then owner permission
                        ' on the source mailbox, identified by its distinguishedName. If either
                        ' helper returns False, an exception is thrown.
                        If Not (_Exchange10Helper.SetFullAccessMailboxPermission(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", True), FilePropsObj.GetProp("NTSID"))) Then
                            Throw New Exception("Error setting source SID MailboxPermission - required for IntraOrg migrations. The Error was: " & ErrorMsg)
                        End If
                        If Not (_Exchange10Helper.SetMailboxOwnerPermission(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", True), FilePropsObj.GetProp("NTSID"))) Then
                            Throw New Exception("Error setting source SID Owner MailboxPermission - required for IntraOrg migrations. The Error was: " & ErrorMsg)
                        End If
                        ' After the mandatory properties are applied, there is a fixed 15000 ms
                        ' pause before msExchDelegateListLink is read.
                        _Exchange10Helper.ApplyMandatoryProperties(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", True))
                        Thread.Sleep(15000)
                        Try
                            ' msExchDelegateListLink is rewritten without empty entries and
                            ' without the source's own DN. For example, [SourceDN, DN-A, '']
                            ' becomes [DN-A]. If nothing remains, the attribute is cleared and
                            ' committed rather than set to an empty array.
                            Dim NewDelegateList As New List(Of String)
                            ' The delegate list is filtered against the source object's own DN.
                            Dim SourceDN As String = GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", True)
                            Dim msExchDelegateListLink = GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchDelegateListLink", True)
                            If Not msExchDelegateListLink Is Nothing Then
                                ' A multi-valued attribute arrives as an Array and a single value
                                ' arrives as a String; both shapes are filtered the same way.
                                If TypeOf (msExchDelegateListLink) Is Array Then
                                    For Each delegateLinkDn In msExchDelegateListLink
                                        If delegateLinkDn <> String.Empty AndAlso delegateLinkDn <> SourceDN Then NewDelegateList.Add(delegateLinkDn)
                                    Next
                                ElseIf TypeOf (msExchDelegateListLink) Is String Then
                                    If msExchDelegateListLink <> String.Empty AndAlso msExchDelegateListLink <> SourceDN Then NewDelegateList.Add(CStr(msExchDelegateListLink))
                                End If
                                ' NewDelegateList.Count is used as a Boolean: any nonzero count
                                ' sets the filtered list, and zero clears the attribute.
                                If NewDelegateList.Count Then SetProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchDelegateListLink", NewDelegateList.ToArray, True) Else Selection.SourceRecipient.CurrentDirectoryObject.Properties.Item("msExchDelegateListLink").Clear() : Selection.SourceRecipient.CurrentDirectoryObject.CommitChanges()
                            End If
                        Catch ex As Exception
                            ' A failure while rewriting the delegate list only logs a warning. The
                            ' permissions set above are kept.
                            WarningEvent(Selection, "Could not set the msExchDelegateListLink to remove the source objects DN. This may cause the Outlook client to show more than one mailbox tree in the client view. Please clear this value manually.", 5439)
                        End Try
                    Else
                        Throw New Exception("Error setting source SID MailboxPermission - required for IntraOrg migrations")
                    End If
                    ' Exit Sub inside the Using block still disposes FilePropsObj.
                    Exit Sub
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the GUID's bytes in Guid.ToByteArray order, each written as a backslash plus two
    ''' lowercase hex digits, which is the escaped form LDAP filters take for binary values. The
    ''' first three groups come out byte-reversed. For example, 00112233-4455-6677-8899-aabbccddeeff
    ''' gives \33\22\11\00\55\44\77\66\88\99\aa\bb\cc\dd\ee\ff, 48 characters. Input the Guid
    ''' constructor cannot parse throws.
    ''' </summary>
    Private Function ConvertGuidToOctectString(ByVal objectGuid As String) As String
        Dim guidValue As New System.Guid(objectGuid)
        Dim byteGuid() As Byte = guidValue.ToByteArray()
        Dim queryGuid As String = ""

        For Each byteValue In byteGuid
            queryGuid += "\" + byteValue.ToString("x2")
        Next

        Return queryGuid
    End Function

    ''' <summary>
    ''' Finds the source's explicit ExtendedRight rules whose ObjectType equals sendAsType. For
    ''' targets other than Office 365, each rule is added to the target's DACL; for Office 365
    ''' targets it is only logged as cached. Every matching SID is written to an in-memory cache
    ''' saved through _MapiClass. For Office 365 targets, the method then makes sure a
    ''' HASDELEG:TRUE@ marker keyed by the source's NativeGuid is on the target, either on the
    ''' coexistence object or through SetMailbox.
    ''' </summary>
    Private Sub DoMigrationSendAsPermissions(selection As MigrationSelection)
        Dim srcEntry As DirectoryEntry = selection.SourceRecipient.CurrentDirectoryObject

        StatusEvent(selection, "Analyzing source mailbox for explicit Send-As permissions...", True, 200, Nothing)

        'This controls the object type of the ACE we want
        'to apply.  It must be the same type as the migrated user object
        Dim sendAsType As New Guid("ab721a54-1e2f-11d0-9819-00aa0040529b")

        '-- Process Send-As permissions --'
        Dim SendAsCacheStream As New BinaryWriter(New MemoryStream)
        ' Writes a 4-byte Int32 zero as a placeholder for the count, which is overwritten once all
        ' rules have been seen. Each SID then follows as a length-prefixed string.
        SendAsCacheStream.Write(0)

        Dim LocalCount As Integer = 0
        ' With these arguments, GetAccessRules returns explicit rules only, not inherited ones,
        ' with identities expressed as SIDs.
        For Each accessRule As ActiveDirectoryAccessRule In srcEntry.ObjectSecurity.GetAccessRules(True, False, GetType(SecurityIdentifier))
            ' The rights must equal ExtendedRight exactly. A rule that combines ExtendedRight with
            ' other rights does not match.
            If accessRule.ActiveDirectoryRights = ActiveDirectoryRights.ExtendedRight Then
                If accessRule.ObjectType.Equals(sendAsType) Then
                    'This is a send-as permission we need to preserve
                    SendAsCacheStream.Write(accessRule.IdentityReference.Value)
                    ' LocalCount counts every matching rule, whether or not the target update
                    ' below succeeds.
                    LocalCount += 1
                    If MigrationPackage.MigrationType.TargetExchangeVersion <> Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange365 Then
                        Dim tgtEntry As DirectoryEntry = selection.TargetRecipient.CurrentDirectoryObject

                        ' Limiting SecurityMasks to Dacl means only the DACL part of the security
                        ' descriptor is read and written on commit.
                        tgtEntry.Options.SecurityMasks = System.DirectoryServices.SecurityMasks.Dacl

                        'Perfom the ACE addition
                        tgtEntry.ObjectSecurity.AddAccessRule(accessRule)

                        Try
                            'This should work if we have ACL privileges
                            tgtEntry.CommitChanges()


                            'Attempt to translate the user name to SAM Account Name
                            'if possible (this is more useful to the user)
                            Dim UserName As String
                            Try
                                ' Translating to NTAccount gives a readable domain\name. If the
                                ' SID cannot be resolved, the raw SID string is used instead.
                                UserName = accessRule.IdentityReference.Translate(GetType(NTAccount)).Value
                            Catch ex As Exception
                                UserName = accessRule.IdentityReference.Value
                            End Try

                            StatusEvent(selection, "Added Send-As permission for user '" & UserName & "'", True, 200, Nothing)
                        Catch ex As Exception
                            ' A failed commit only logs a warning. The target's cache is reloaded
                            ' and the loop moves on to the next rule.
                            WarningEvent("Failed to add Send-As permission for source SID [" & accessRule.IdentityReference.Value & "].  ERROR: " & ex.Message, 200)
                            tgtEntry.RefreshCache()
                        End Try
                    Else
                        ' For Office 365 targets no ACE is written; the rule survives only as the
                        ' SID already written to the cache stream.
                        Try
                            'Attempt to translate the user name to SAM Account Name
                            'if possible (this is more useful to the user)
                            Dim UserName As String
                            Try
                                UserName = accessRule.IdentityReference.Translate(GetType(NTAccount)).Value
                            Catch ex As Exception
                                UserName = accessRule.IdentityReference.Value
                            End Try

                            StatusEvent(selection, "Added cached Send-As permission for user '" & UserName & "' to target mailbox.  Cached value will be restored by the Delegate Resolver, if possible.", True, 4432, Nothing)
                        Catch ex As Exception
                            WarningEvent("Failed to cache the Send-As permission for source SID [" & accessRule.IdentityReference.Value & "].  ERROR: " & ex.Message, 200)
                        End Try
                    End If
                End If
            End If
        Next

        '-- Set Send-As cache --'
        If LocalCount Then
            ' Seeking the writer back to offset 0 overwrites the 4-byte placeholder with the real
            ' count. For example, with two Send-As rules the stream starts with 2, followed by two
            ' SID strings. When no rule matched, nothing is saved.
            SendAsCacheStream.Seek(0, SeekOrigin.Begin)
            SendAsCacheStream.Write(LocalCount)

            'Send-As permissions exist, so save the cache value
            If Not _MapiClass Is Nothing Then
                ' The whole MemoryStream buffer, count prefix included, is handed to _MapiClass.
                ' When _MapiClass is Nothing, only a warning is logged.
                _MapiClass.SetTargetMailboxSendAsPermissionsCache(DirectCast(SendAsCacheStream.BaseStream, MemoryStream).ToArray)
            Else
                WarningEvent(selection, "Could not save the SendAs permissions to the target mailbox for further processing as the option to not do MAPI data was enabled for this batch.", 344343)
            End If
        End If

        'Set the permission cache on the appropriate object
        If MigrationPackage.MigrationType.TargetExchangeVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange365 Then
            ' Office 365 targets need MsolUserMailboxData in AdditionalProperties. A proxy list
            ' already stored under MsolUserMailboxProxys is preferred over the mailbox's
            ' EmailAddresses, so changes made by earlier calls are kept.
            Dim tgtMSOLUserData As Office365Mailbox = selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData")

            Dim tgtMailBoxEmailAddresses As List(Of String)
            If selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserMailboxProxys") Then
                tgtMailBoxEmailAddresses = selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys")
            Else
                tgtMailBoxEmailAddresses = tgtMSOLUserData.EmailAddresses
            End If

            ' The marker is HASDELEG:TRUE@ plus the source's NativeGuid. If it is already in the
            ' target's address list, nothing further happens.
            If Not tgtMailBoxEmailAddresses.Contains("HASDELEG:TRUE@" & selection.SourceRecipient.CurrentDirectoryObject.NativeGuid) Then
                If MigrationPackage.CurrentMigrationScenario = MigrationScenario.Coexistence Then
                    ' In coexistence, the marker goes on the coexistence directory object. If that
                    ' object's proxy addresses already contain the marker, the method returns.
                    If Not selection.TargetRecipient.CurrentCoexistanceObject Is Nothing Then
                        Try
                            Dim coexistAddress() As String = GetProxyAddressesFromDirEntry(selection.TargetRecipient.CurrentCoexistanceObject, False)
                            If Not coexistAddress Is Nothing Then
                                For Each SMTPAddresStr As String In coexistAddress
                                    If SMTPAddresStr.Contains("HASDELEG:TRUE@" & selection.SourceRecipient.CurrentDirectoryObject.NativeGuid) Then
                                        Exit Sub
                                    End If
                                Next
                            End If
                            selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add("HASDELEG:TRUE@" & selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                            ' Alongside the marker, a 365LEGDN: value carrying the Office 365
                            ' LegacyExchangeDN is added, and both are committed together.
                            selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add("365LEGDN:" & tgtMSOLUserData.LegacyExchangeDN)
                            tgtMailBoxEmailAddresses.Add("365LEGDN:" & tgtMSOLUserData.LegacyExchangeDN)

                            selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()
                            ' The in-memory list gets the marker only after CommitChanges
                            ' succeeds. The list is then stored back under MsolUserMailboxProxys
                            ' so later calls see it.
                            tgtMailBoxEmailAddresses.Add("HASDELEG:TRUE@" & selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                            selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys") = tgtMailBoxEmailAddresses
                        Catch ex As Exception
                            ' Failures are logged as errors and the method does not throw.
                            ErrorEvent(selection, "Failed to update source object for Delegate resolution. ", ex, False)
                        End Try
                    End If
                Else
                    ' Outside coexistence, the marker is added to the list first. The whole list
                    ' is then sent as EmailAddresses through SetMailbox, using the target Office
                    ' 365 credentials and the target user's ID.
                    tgtMailBoxEmailAddresses.Add("HASDELEG:TRUE@" & selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                    Dim tgtUserData As MsolUser = selection.TargetRecipient.AdditionalProperties("MsolUserData")

                    Dim mailboxUpdate As New Dictionary(Of String, Object)
                    mailboxUpdate.Add("EmailAddresses", tgtMailBoxEmailAddresses.ToArray)
                    Try
                        ' The mailbox data returned by SetMailbox replaces MsolUserMailboxData,
                        ' and the updated list is stored for later calls.
                        selection.TargetRecipient.AdditionalProperties("MsolUserMailboxData") = Ellerix365Proxy.SetMailbox(_MigrationPackage.TargetOffice365Info.Office365UserName, _MigrationPackage.TargetOffice365Info.Office365Password, tgtUserData.ID, mailboxUpdate)
                        selection.TargetRecipient.AdditionalProperties("MsolUserMailboxProxys") = tgtMailBoxEmailAddresses
                    Catch ex As Exception
                        ' If SetMailbox fails, the marker is taken back out of the list so it is
                        ' not kept as though it had been saved.
                        tgtMailBoxEmailAddresses.Remove("HASDELEG:TRUE@" & selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                        ErrorEvent(selection, "Failed to update target object for Delegate resolution. ", ex, False)
                    End Try
                End If
            End If
        End If

    End Sub

    Private Function DoesBackupCoExistenceObjectStillExistInSource(ByVal BackupObjectGuid As String) As Boolean
        Using LDAPServerConnectionObj As New DirectoryEntry(("LDAP://" & _MigrationPackage.SourceEnvironment.DomainController.DomainControllerName & ":" & _MigrationPackage.SourceEnvironment.DomainController.LdapPort.ToString), (_MigrationPackage.SourceEnvironment.DomainController.Domain & "\" & _MigrationPackage.SourceEnvironment.DomainController.UserName), _MigrationPackage.SourceEnvironment.DomainController.Password, (AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind))
            Using searcher As DirectorySearcher = Ellerix.CommonClasses.LDAP.Common.CreateDirectorySearcher(False, LDAPServerConnectionObj, System.DirectoryServices.SearchScope.Subtree, "", New String() {})
                searcher.PropertiesToLoad.Add("distinguishedName")
                ' For example, a GUID string becomes
                ' (&(ObjectCategory=user)(objectGuid=\33\22...)), with the bytes in ToByteArray
                ' order as ConvertGuidToOctectString produces them.
                searcher.Filter = String.Format("(&(ObjectCategory=user)(objectGuid={0}))", ConvertGuidToOctectString(BackupObjectGuid))
                If Not (searcher.FindOne Is Nothing) Then Return True Else Return False
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Logs one mode banner, chosen in priority order. Dry run comes first, with an extra Office
    ''' 365 line when the target is Office 365. Otherwise IntraOrg, and otherwise Office 365 if
    ''' either side is Office 365. An ordinary migration logs nothing, and an IntraOrg dry run logs
    ''' only the dry-run banner.
    ''' </summary>
    Private Sub DOLogMigrationType(ByVal Selection As MigrationSelection)
        'Log that we are operating in one of the standard DRY RUN Modes
        If _MigrationPackage.IsDryRunMode Then
            StatusEvent(Selection, "!- Starting migration in Dry Run Mode -!", True, 2020, Nothing)
            If _MigrationPackage.MigrationType.TargetExchangeVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange365 Then
                ' The scenario name is taken from the MigrationScenario enum member's name via
                ' Enum.GetName.
                StatusEvent(Selection, "!- Starting Office 365 based migration -! Mode: " & System.Enum.GetName(GetType(MigrationScenario), MigrationPackage.CurrentMigrationScenario), True, 2020, Nothing)
            End If
        ElseIf _MigrationPackage.MigrationType.IntraOrgMigration Then
            StatusEvent(Selection, "!- Starting migration in IntraOrg Mode -!", True, 2020, Nothing)
        ElseIf (_MigrationPackage.MigrationType.TargetExchangeVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange365 OrElse _MigrationPackage.MigrationType.SourceExchangeVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange365) Then
            StatusEvent(Selection, "!- Starting Office 365 based migration -! Mode: " & System.Enum.GetName(GetType(MigrationScenario), MigrationPackage.CurrentMigrationScenario), True, 2020, Nothing)
        End If
    End Sub

End Class
