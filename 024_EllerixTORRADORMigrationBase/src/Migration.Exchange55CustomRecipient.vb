' Creates an Exchange 5.5 style custom recipient, a "Remote-Address" directory object, for a
' migrated recipient when coexistence is enabled, and also holds a case-insensitive lookup helper
' for string lists. The create routine chooses a container, adds an object with a GUID-based CN,
' derives a target SMTP address from the first enabled namespace option, then writes uid, target
' address, X500 proxies and mail attributes, committing after each group. Failures to bind the
' container or add the object are recorded in _Exceptions and then raised as a new exception
' carrying a constant message. Some later failures are recorded or ignored and processing
' continues. It ends with optional distribution list membership, email address setup and storing
' the new entry on the selection.
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.IO
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Security.Principal
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.DirectoryServices.Protocols
Imports System.Management.Automation
Imports Microsoft.Exchange.Management.PowerShell
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports System.Xml.Linq
Imports Ellerix.TORRADOREx2003Mgmt


Imports Ellerix.TORRADORMigrationBase.MAPI
Imports Ellerix.TORRADORMigrationBase.MAPI.StaticFunctions
Imports ScriptCmdlet = Ellerix.MMMCMEMgmt.ScriptCmdlet


Partial Public Class Migration
    Implements IDisposable


    '********************************************************************************************
    '
    '                  MIGRATION PACKAGE SETTINGS AND EXCEPTIONS PROPERTIES  
    '
    '*********************************************************************************************


    Private Function SearchForValueInGenericStringArray(ByVal StringArray As List(Of String), ByVal StringValueToLocate As String) As Boolean

        ' Returns False for a missing list, an empty search value or an empty list. Otherwise each
        ' entry is lowered and compared with the lowered search value, so "Admin" matches "admin".
        If StringArray Is Nothing Then
            Return False
        End If

        ' In Visual Basic this comparison is also True when StringValueToLocate is Nothing, so a
        ' null value returns False here instead of failing later at ToLower.
        If StringValueToLocate = "" Then
            Return False
        End If

        ' The function name carries False as the result when the loop finishes without a match.
        SearchForValueInGenericStringArray = False

        If StringArray.Count = 0 Then
            Return False
        End If

        For Each s As String In StringArray
            If s.ToLower = StringValueToLocate.ToLower Then
                Return True
            End If
        Next
    End Function

#Region "Create Custom Recipient Region"

    ''' <summary>
    ''' Does nothing unless coexistence is on. The container and the new object must be in place
    ''' before any property is written, because each later step writes to TargetEntry.
    ''' </summary>
    Private Sub DoCreate55CustomRecipient(ByVal Selection As MigrationSelection)
        Dim E55CRPrimaryRecipientAddress As String = String.Empty
        Dim UICOExist As UICOExistence = _MigrationPackage.UISettings.UICOExistenceSettings
        If UICOExist.IsCoexistence Then
            'a MCC has been selected
            Dim CustRecOptions As ContactCreationOptions = UICOExist.ContactCreationOptions
            'where do we create the custom recipent?
            Dim contactContainer As DirectoryEntry = Nothing
            ' The container is either the parent of the source object or a configured path that is
            ' bound with the source domain controller's credentials.
            If CustRecOptions.SameLocationAsSource Then
                contactContainer = Selection.SourceRecipient.CurrentDirectoryObject.Parent
            Else
                Dim ContactContainerPath As String = _MigrationPackage.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource
                Dim sourceDC As EllerixDomainController = _MigrationPackage.SourceEnvironment.DomainController
                Try
                    ' A bind failure is recorded and leaves contactContainer as Nothing, which
                    ' makes the check below throw.
                    contactContainer = EllerixADHelper.GetAdObject( _
                                    ContactContainerPath, sourceDC.Domain, sourceDC.UserName, sourceDC.Password, True)
                Catch ex As Exception
                    'Move along here......
                    _Exceptions.Add(ex)
                    contactContainer = Nothing
                End Try
                sourceDC = Nothing
            End If
            If contactContainer Is Nothing Then
                Throw New Exception(EnumAndConstant.STR_CouldNotBindToTargetContainerToCreateContactObje55)
            End If
            Dim NewContact As DirectoryEntry = Nothing
            Try
                ' The CN is a GUID with its hyphens removed, giving 32 hex characters, so each new
                ' object gets a distinct name.
                NewContact = contactContainer.Children.Add("CN=" & System.Guid.NewGuid().ToString().Replace("-", ""), "Remote-Address")
            Catch ex As Exception
                _Exceptions.Add(ex)
                NewContact = Nothing
            End Try
            If NewContact Is Nothing Then
                Throw New Exception(EnumAndConstant.STR_CouldNotAddNewContactObjectToTargetContainerPlas)
            End If
            'Bring the target SMTP address in line with the source.
            Dim NewContactTargetSmtp As String = String.Empty

            ' Only the first true option in this chain is used. The namespace is appended directly
            ' to a local part, so it has to carry its own "@" to form an address.
            If CustRecOptions.SmtpNamespaceOption.GenerateNewGuid Then
                'Generate a new Guid.
                'This is just need to be consistent with DoPropsMig_createContact
                NewContactTargetSmtp = System.Guid.NewGuid().ToString() _
                                       & CustRecOptions.SmtpNamespaceOption.SmtpNamespace

            ElseIf CustRecOptions.SmtpNamespaceOption.SourceAlias Then
                ' Uses the source uid as the local part. An empty uid falls back to a GUID.
                Dim SourceAlias As String = CStr(GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "uid", True))
                If SourceAlias <> String.Empty Then
                    'The source alias is not empty.
                    NewContactTargetSmtp = SourceAlias & CustRecOptions.SmtpNamespaceOption.SmtpNamespace
                Else
                    'Either the source object doeS not have an SMTP primary or prefix is bad.
                    'We use GUID instead.
                    NewContactTargetSmtp = System.Guid.NewGuid().ToString() _
                                        & CustRecOptions.SmtpNamespaceOption.SmtpNamespace
                End If
            ElseIf CustRecOptions.SmtpNamespaceOption.UseTargetSamAccountName Then
                ' Uses the target object's sAMAccountName as the local part, with a GUID fallback
                ' when it is empty.
                Dim TargetSamAccountName As String = CStr(GetProp(Selection.TargetRecipient.CurrentDirectoryObject, "sAMAccountName", True))
                If TargetSamAccountName <> String.Empty Then
                    'The target sAMAccountName object is not empty.
                    NewContactTargetSmtp = TargetSamAccountName & CustRecOptions.SmtpNamespaceOption.SmtpNamespace
                Else
                    'Either the target object does not have an sAMAccountName.
                    'We use GUID instead.
                    NewContactTargetSmtp = System.Guid.NewGuid().ToString() _
                                        & CustRecOptions.SmtpNamespaceOption.SmtpNamespace
                End If
            ElseIf CustRecOptions.SmtpNamespaceOption.SameAsSource Then
                If Selection.SourceRecipient.PrimarySmtp.Contains("@") Then
                    'We need to retain original - this is just what the coexisting outlook crowd are expecting
                    NewContactTargetSmtp = Selection.SourceRecipient.PrimarySmtp.Split("@")(0).Replace("SMTP:", String.Empty) _
                                        & CustRecOptions.SmtpNamespaceOption.SmtpNamespace
                Else
                    'We use GUID instead.
                    NewContactTargetSmtp = System.Guid.NewGuid().ToString() _
                                        & CustRecOptions.SmtpNamespaceOption.SmtpNamespace
                End If

            End If

            ' Covers the case where no option was selected, so the address is never empty after
            ' this point.
            If String.IsNullOrEmpty(NewContactTargetSmtp) Then
                'Finally, this is just a catch-all.
                NewContactTargetSmtp = System.Guid.NewGuid().ToString() _
                                        & CustRecOptions.SmtpNamespaceOption.SmtpNamespace
            End If

            Dim SourceEntry As DirectoryEntry = Selection.SourceRecipient.CurrentDirectoryObject
            Dim TargetEntry As DirectoryEntry = NewContact
            'invoke the basic property migration and update the target
            Try
                ' A refresh failure is recorded, and the code carries on with whatever the source
                ' entry already has cached.
                SourceEntry.RefreshCache()
            Catch ex As Exception
                _Exceptions.Add(ex)
                'Usually has to do with child AD domain references.
            End Try

            If CustRecOptions.HideContactFromAddressBook Then
                SetProp(TargetEntry, "Hide-From-Address-Book", True)
            End If
            ' When the source has no uid, its rdn is used instead.
            If GetStringProp(SourceEntry, "uid") <> "" Then
                TargetEntry.Properties("uid").Value = GetStringProp(SourceEntry, "uid")
            Else
                TargetEntry.Properties("uid").Value = GetStringProp(SourceEntry, "rdn")
            End If


            SetProp(TargetEntry, "Target-Address", "SMTP:" & NewContactTargetSmtp)
            SetProp(TargetEntry, "MAPI-Recipient", True, True)

            ' With DirectoryEntry, a child added through Children.Add only exists in the directory
            ' after this first commit. Everything written above is sent in this one commit.
            TargetEntry.CommitChanges()

            If GetStringProp(SourceEntry, "otherMailbox") <> "" Then
                ' Replaces the new object's otherMailbox with the source's values. The proxies
                ' added below are appended to that list.
                TargetEntry.Properties("otherMailbox").Value = GetProp(SourceEntry, "otherMailbox")
                TargetEntry.CommitChanges()
            End If

            ' Keeps the source legacyExchangeDN as an X500 proxy on the new object.
            TargetEntry.Properties("otherMailbox").Add("X500:" & Selection.SourceRecipient.LegacyExchangeDN)
            TargetEntry.CommitChanges()

            'get target user's X500

            If Selection.TargetRecipient.TargetLegacyExchangeDN <> String.Empty Then

                TargetEntry.Properties("otherMailbox").Add("x500:" & Selection.TargetRecipient.TargetLegacyExchangeDN)
                TargetEntry.CommitChanges()


                ' When the target user's current legacyExchangeDN in AD differs from
                ' TargetLegacyExchangeDN, both values end up as x500 proxies.
                If Not String.Equals(GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN"), Selection.TargetRecipient.TargetLegacyExchangeDN) _
                Then
                    'If the legacyExchangeDN of the linked user in AD is not equal to the TargetLegacyExchangeDN then we will add this new x500 to be added into E55CR
                    TargetEntry.Properties("otherMailbox").Add("x500:" & GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN"))
                    TargetEntry.CommitChanges()

                End If

            End If

            Try
                ' A conversion failure leaves E55CRPrimaryRecipientAddress empty. That empty value
                ' is still passed to SetEmailAddressesOnTarget_ContactCreate.
                E55CRPrimaryRecipientAddress = DNtoX500(GetStringProp(TargetEntry, "distinguishedName"))
            Catch ex As Exception
                'just trapping the execption
            End Try

            ' Runs after the commits above, so the copied properties are applied to an object that
            ' already exists.
            DoPropsMigration_ContactCreate(SourceEntry, TargetEntry)

            'Add the moved obj source DN to the info field of the contact.
            Try
                ' Rereads the object after the property migration. Any failure is ignored
                ' silently.
                TargetEntry.RefreshCache()
            Catch ex As Exception
            End Try

            ' The info text records the local time of creation and the source object's ADSI path.
            TargetEntry.Properties("info").Value = "This custom recipient created on " & System.DateTime.Now & _
                                                    " in support of migrated Exchange object " & SourceEntry.Path.ToString

            ' When the setting is 1, mail and rfc822Mailbox take the source primary address, or
            ' the primary from proxyAddresses if the source primary is empty. Otherwise they take
            ' the generated target address.
            If HelperClass.ObtainAppSetting("SetSourcePrimaryAsE55CRPrimary", HelperClass.AppSettingType.Control) = 1 Then
                'Make E55CR Primary Culured to Exchange 2016\2019 reading email address as SMTP:
                Dim preferredPrimarySMTPAddress As String = Selection.SourceRecipient.PrimarySmtp
                If String.IsNullOrEmpty(preferredPrimarySMTPAddress) Then
                    preferredPrimarySMTPAddress = GetPrimarySMTPFromProxyAddresses(SourceEntry, True)
                End If

                If Not String.IsNullOrEmpty(preferredPrimarySMTPAddress) Then
                    ' IndexOf plus 1 is non-zero only when a colon exists. A colon at index 4
                    ' means a four-letter prefix such as "SMTP:", which is stripped, so
                    ' "SMTP:jdoe@x" becomes "jdoe@x". A colon anywhere else cuts the text from the
                    ' colon to the end, so "jdoe@x:1" becomes "jdoe@x".
                    If preferredPrimarySMTPAddress.IndexOf(":") + 1 <> 0 Then
                        If preferredPrimarySMTPAddress.IndexOf(":") = 4 Then
                            preferredPrimarySMTPAddress = preferredPrimarySMTPAddress.Remove(0, preferredPrimarySMTPAddress.IndexOf(":") + 1)
                        Else
                            preferredPrimarySMTPAddress = preferredPrimarySMTPAddress.Remove(preferredPrimarySMTPAddress.IndexOf(":"), preferredPrimarySMTPAddress.Length - preferredPrimarySMTPAddress.IndexOf(":"))
                        End If

                    End If

                    AddPrimarySMTPAddressToMailAttribute_ContactCreate(TargetEntry, preferredPrimarySMTPAddress)
                    TargetEntry.Properties("rfc822Mailbox").Value = preferredPrimarySMTPAddress
                End If
            Else
                'Set main MAIL attribute for TargetEntry to NewTargetSmtp
                SetProp(TargetEntry, "rfc822Mailbox", NewContactTargetSmtp)
                ' In this branch the source primary is kept as a lowercase "smtp:" secondary
                ' proxy, with any "SMTP:" prefix removed.
                SetProp(TargetEntry, "mail", NewContactTargetSmtp)

                'Until a Custom Recipient source primary smtp is added as a secondary address.
                TargetEntry.Properties("otherMailbox").Add("smtp:" & Selection.SourceRecipient.PrimarySmtp.Replace("SMTP:", String.Empty))
                TargetEntry.CommitChanges()
            End If

            ' Copies the source textEncodedORaddress onto the new object unchanged.
            SetProp(TargetEntry, "textEncodedORaddress", GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "textEncodedORaddress"))


            ' Reports the generated target address together with the container's distinguished
            ' name.
            StatusEvent(Selection, EnumAndConstant.STR_NewContactCreatedWithTheTargetaddressOf & NewContactTargetSmtp & EnumAndConstant.STR_InTheFollowingLocation & GetStringProp(contactContainer, "distinguishedName"))

            'Is a PDL or DL specified?
            If CustRecOptions.AddContactToDistribution Then
                ' Distribution list membership is added only when the option asks for it.
                Add55ContactToAllDls(Selection, SourceEntry, TargetEntry)
            End If

            ' Receives both the X500-style primary, which may be empty, and the generated SMTP
            ' address.
            SetEmailAddressesOnTarget_ContactCreate(Selection, E55CRPrimaryRecipientAddress, NewContactTargetSmtp, False)

            ' Makes the new entry available to callers through the selection's
            ' CurrentCoexistanceObject.
            Selection.TargetRecipient.CurrentCoexistanceObject = TargetEntry

            CustRecOptions = Nothing
            UICOExist = Nothing
        End If

    End Sub

#End Region

End Class
