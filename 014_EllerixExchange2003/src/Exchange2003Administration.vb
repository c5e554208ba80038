' Administers mailbox-enabled Active Directory user and group objects through
' System.DirectoryServices and ADSI. It toggles OWA and MAPI entries in the multi-valued
' ProtocolSettings attribute, disables Windows accounts while setting msExchMasterAccountSID and
' msExchUserAccountControl, and edits mailbox and group security descriptors. The constructor
' loads the protocol strings from application settings, seeding any missing setting from the field
' defaults, so the four protocol methods match whatever the settings hold. The mailbox-permission
' methods read MailboxRights late-bound, append an entry with AddAce, reorder with ReorderACL, and
' write back through CallByName and SetInfo. Disable_MBE_WindowsAccount combines
' IsAccountDisabled, SetMsExchangeMasterAccountSID_Self and DisableUserAccount, and the SID
' helpers turn directory SIDs into NT account names.
Imports Ellerix.TORRADORCommon

Public Class Exchange2003Administration
    ''' <summary>
    ''' Native entry point that returns a fresh ADsSID COM object; SetAssociatedExternal calls it to
    ''' build the byte form of a trustee's SID from a WinNT path.
    ''' </summary>
    Private Declare Auto Function ADsSID Lib "comlibs.dll" () As ADSSECURITYLib.ADsSID

    ''' <summary>
    ''' ACE flag, access-mask and ACE-type values used when building entries and when sorting them
    ''' in ReorderACL; the audit and alarm types are declared but are not sorted into any group
    ''' there.
    ''' </summary>
    Private Const ADS_ACEFLAG_INHERIT_ACE As Integer = 2 'Inherit the current permissions entry to child objects.
    Private Const ADS_RIGHT_DS_CREATE_CHILD As Integer = 1   'Create Child ACE
    Private Const ADS_ACETYPE_ACCESS_ALLOWED As Integer = 0
    Private Const ADS_ACETYPE_ACCESS_DENIED As Integer = 1
    Private Const ADS_ACETYPE_SYSTEM_AUDIT As Integer = 2
    Private Const ADS_ACETYPE_ACCESS_ALLOWED_OBJECT As Integer = 5
    Private Const ADS_ACETYPE_ACCESS_DENIED_OBJECT As Integer = 6
    Private Const ADS_ACETYPE_SYSTEM_AUDIT_OBJECT As Integer = 7
    Private Const ADS_ACETYPE_SYSTEM_ALARM_OBJECT As Integer = 8


    Public _MigrationPackage As DomainObjects.MigrationPackage
    Public _SourceActiveDirectory, _TargetActiveDirectory As Object

    ''' <summary>
    ''' WMI namespace and class that GetE2KPreferredDC enumerates on the Exchange server.
    ''' </summary>
    Private Const cWMINameSpace As String = "root/MicrosoftExchangeV2"
    Private Const cWMIInstance As String = "Exchange_DSAccessDC"

    ''' <summary>
    ''' Used as the inherited-ACE bit by ReorderACL and also passed as the flags argument of the WMI
    ''' InstancesOf call.
    ''' </summary>
    Private Const ADS_ACEFLAG_INHERITED_ACE As Integer = 16  ' (0x10)
    ''' <summary>
    ''' Bit of userAccountControl that IsAccountDisabled tests and DisableUserAccount sets or
    ''' clears.
    ''' </summary>
    Private Const ADS_UF_ACCOUNTDISABLE As Integer = 2

    ''' <summary>
    ''' Defaults only: the constructor replaces each of these with the stored application setting.
    ''' Contains and Remove compare whole values, so a protocol method finds an entry only when it
    ''' matches the stored string exactly.
    ''' </summary>
    Private DisableOWA As String = "HTTP§0§1§§§§§§"
    Private EnableOWA As String = "HTTP§1§1§§§§§§"
    Private DisableOWA2007 As String = "OWA§0"
    Private EnableOWA2007 As String = "OWA§1"

    ''' <summary>
    ''' The MAPI strings differ in field layout from the OWA ones, and each has a separate 2007-form
    ''' variant that is chosen by Exchange version in the MAPI methods.
    ''' </summary>
    Private DisableMapi2007 As String = "MAPI§0§§§§§§§"
    Private DisableMaPI As String = "MAPI§0§0§§§§§§"
    Private EnableMaPI As String = "MAPI§1§0§§§§§§"
    Private EnableMaPI2007 As String = "MAPI§1§§§§§§§"


    Private Function GetE2KPreferredDC(ByVal E2KServer As String, Optional ByVal Domain As String = "", Optional ByVal username As String = "", Optional ByVal password As String = "") As String
        ' Any failure, including a failed connection, jumps to L0, and the method returns whatever
        ' was found so far, which is an empty string if nothing matched.
        On Error GoTo L0

        Dim E2K_PreferedDC As String = String.Empty
        Dim wmiServices As WbemScripting.SWbemServices
        Dim locator As New WbemScripting.SWbemLocator
        If Domain <> String.Empty Then
            wmiServices = locator.ConnectServer(E2KServer, cWMINameSpace, Domain & "\" & username, password, "", "", 0)
        Else
            wmiServices = locator.ConnectServer(E2KServer, cWMINameSpace, "", "", "", "", 0)
        End If

        ' The loop stops at the first qualifying entry, so when several instances have Type 1 the
        ' enumeration order decides which name is returned.
        Dim DSAccess As WbemScripting.SWbemObjectSet = wmiServices.InstancesOf(cWMIInstance, ADS_ACEFLAG_INHERITED_ACE)
        Dim DSAccessProps As WbemScripting.SWbemPropertySet
        Dim DsAccessProp As WbemScripting.SWbemProperty
        For Each DSAccessObj As WbemScripting.SWbemObject In DSAccess
            DSAccessProps = DSAccessObj.Properties_
            'type 1 = DC (2 is GC, need the DC)
            DsAccessProp = DSAccessProps.Item("Type")
            ' Only when the "name" property exists is the value taken and the loop exited; a Type
            ' 1 instance without one is skipped and the search continues.
            If DsAccessProp.Value = 1 Then
                DsAccessProp = Nothing
                DsAccessProp = DSAccessProps.Item("name")
                If Not DsAccessProp Is Nothing Then
                    E2K_PreferedDC = DsAccessProp.Value
                    Exit For
                End If
            End If

        Next

L0:
        Return E2K_PreferedDC

    End Function

    ''' <summary>
    ''' Builds a new list in the order deny, deny-object, allow, allow-object, then the
    ''' inheritedAces bucket, and copies the source revision. ACEs of any other type, such as audit
    ''' entries, land only in the inherited bucket, and only when bMakeExplicit is False.
    ''' </summary>
    Private Function ReorderACL(ByVal objDACL As ActiveDs.AccessControlList, ByVal bMakeExplicit As Boolean) As ActiveDs.AccessControlList
        Dim objSD As New ActiveDs.SecurityDescriptor
        Dim ace As ActiveDs.AccessControlEntry

        Dim NewDacl As New ActiveDs.AccessControlList
        Dim originalDenyAces As New ActiveDs.AccessControlList
        Dim inheritedAces As New ActiveDs.AccessControlList
        Dim originalAllowAces As New ActiveDs.AccessControlList
        Dim originalDeny_ObjectAces As New ActiveDs.AccessControlList
        Dim originalAllow_ObjectAces As New ActiveDs.AccessControlList


        For Each ace In objDACL
            ' With bMakeExplicit True, the inherited bit is cleared by Xor, which is done only
            ' after the And test confirms the bit is set. For example, flags 18 (16 + 2) become 2.
            ' The modified entry then sorts by type like an explicit one.
            If bMakeExplicit = True Then
                If (ace.AceFlags And ADS_ACEFLAG_INHERITED_ACE) = ADS_ACEFLAG_INHERITED_ACE Then
                    ace.AceFlags = ace.AceFlags Xor ADS_ACEFLAG_INHERITED_ACE
                End If
            Else
                ' With bMakeExplicit False, every entry goes into the inherited bucket here and
                ' also into its type bucket below, so it is appended to the result in both places.
                inheritedAces.AddAce(ace)
            End If

            Select Case ace.AceType
                Case ADS_ACETYPE_ACCESS_ALLOWED
                    originalAllowAces.AddAce(ace)
                Case ADS_ACETYPE_ACCESS_DENIED
                    originalDenyAces.AddAce(ace)
                Case ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
                    originalAllow_ObjectAces.AddAce(ace)
                Case ADS_ACETYPE_ACCESS_DENIED_OBJECT
                    originalDeny_ObjectAces.AddAce(ace)
            End Select

        Next

        ' Entries keep their original relative order within each bucket, and only the buckets
        ' themselves are reordered.
        For Each ace In originalDenyAces
            NewDacl.AddAce(ace)
        Next
        For Each ace In originalDeny_ObjectAces
            NewDacl.AddAce(ace)
        Next
        For Each ace In originalAllowAces
            NewDacl.AddAce(ace)
        Next
        For Each ace In originalAllow_ObjectAces
            NewDacl.AddAce(ace)
        Next
        For Each ace In inheritedAces
            NewDacl.AddAce(ace)
        Next


        ' Both callers in this class pass True, so for them the result contains each allow and
        ' deny entry exactly once, with no inherited flags.
        NewDacl.AclRevision = objDACL.AclRevision
        ReorderACL = NewDacl

        NewDacl = Nothing
        inheritedAces = Nothing
        originalAllow_ObjectAces = Nothing
        originalAllowAces = Nothing
        originalDeny_ObjectAces = Nothing
        originalDenyAces = Nothing

    End Function

    ''' <summary>
    ''' Builds one entry from the given values and appends it to the in-memory list; nothing is
    ''' written to the directory here. Callers pass the integer 0 for the type arguments, which
    ''' converts to "0" and means "not set".
    ''' </summary>
    Private Function AddAce( _
    ByVal dacl As ActiveDs.AccessControlList, _
    ByVal TrusteeName As String, _
    ByVal gAccessMask As Integer, _
    ByVal gAceType As Integer, _
    ByVal gAceFlags As Integer, _
    ByVal gFlags As Integer, _
    ByVal gObjectType As String, _
    ByVal gInheritedObjectType As String _
    ) As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim ace As ActiveDs.AccessControlEntry = New ActiveDs.AccessControlEntry
            ace.AccessMask = gAccessMask
            ace.AceType = gAceType
            ace.AceFlags = gAceFlags
            ace.Flags = gFlags
            ace.Trustee = TrusteeName
            ' For example, SetMsExchangeSecurityDescriptor_FullMailboxRights passes 0, so both
            ' ObjectType and InheritedObjectType stay unassigned and the entry applies to the
            ' whole object.
            If gObjectType <> "0" Then
                ace.ObjectType = gObjectType
            End If
            If gInheritedObjectType <> "0" Then
                ace.InheritedObjectType = gInheritedObjectType
            End If
            dacl.AddAce(ace)
            bReturn = True
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception carrying the original text, so bReturn
            ' is False only on paths that never reach the return.
            Throw New Exception(ex.ToString)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Gets the SID from a DirectoryEntry objectSID
    ''' </summary>
    ''' <param name="entry"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' The objectSid attribute is stored a byte array and MUST be converted to a string in the
    ''' proper format before it can be translated into an NTAccount Object
    ''' </remarks>
    Function GetSidFromDirectoryEntry(ByVal entry As System.DirectoryServices.DirectoryEntry, Optional ByVal is55Source As Boolean = False) As System.Security.Principal.SecurityIdentifier

        ' Returns Nothing when entry is Nothing or the collected bytes are empty. Malformed bytes
        ' make the SecurityIdentifier constructor throw, and that exception is not caught here.
        Dim sid As System.Security.Principal.SecurityIdentifier = Nothing

        If Not entry Is Nothing Then
            Dim tmpSid As List(Of Byte) = New List(Of Byte)
            ' In this branch, "Assoc-NT-Account" holds the SID as hexadecimal text. Each pair of
            ' character codes becomes one byte; for example, codes 48 and 65 ("0", "A") parse as
            ' 10.
            If is55Source = True Then
                Dim xSid As Byte() = Ellerix.TORRADORCommon.EllerixADHelperClass.GetBinaryProp(entry, "Assoc-NT-Account", True)
                If xSid.Length > 0 Then
                    ' The loop steps by two and reads xSid(i + 1), so the text must have an even
                    ' length; an odd count reads past the end and throws.
                    For i As Integer = 0 To xSid.Length - 1 Step 2
                        tmpSid.Add(Byte.Parse(Chr(xSid(i)) & Chr(xSid(i + 1)), Globalization.NumberStyles.HexNumber))
                    Next
                End If
            Else
                Dim xSid As Byte() = Ellerix.TORRADORCommon.EllerixADHelperClass.GetBinaryProp(entry, "objectSid", True)
                For Each b As Byte In xSid
                    tmpSid.Add(b)
                Next
            End If
            ' An empty or missing attribute leaves the list empty, so the method returns Nothing
            ' instead of building an invalid identifier.
            If tmpSid.Count > 0 Then
                sid = New System.Security.Principal.SecurityIdentifier(tmpSid.ToArray, 0)
            End If
        End If
        Return sid

    End Function
    ''' <summary>
    ''' Resolves the entry's SID (objectSid, or Assoc-NT-Account when Is55Source is True) to a
    ''' DOMAIN\name string. It returns an empty string for a Nothing entry, a missing SID, or a SID
    ''' that cannot be translated.
    ''' </summary>
    Function GetTrusteFromDirectoryEntry(ByVal de As System.DirectoryServices.DirectoryEntry, Optional ByVal Is55Source As Boolean = False) As String
        Dim NTAccount As String = String.Empty
        If Not de Is Nothing Then
            Dim SID As System.Security.Principal.SecurityIdentifier = GetSidFromDirectoryEntry(de, Is55Source)
            If SID Is Nothing Then
                NTAccount = ""

            Else
                Try
                    ' Translate throws when the SID has no account mapping, for example when it
                    ' comes from an unreachable domain; the catch turns that into an empty string.
                    NTAccount = SID.Translate(GetType(System.Security.Principal.NTAccount)).Value
                Catch ex As Exception
                    NTAccount = ""

                End Try
            End If

        End If
        Return NTAccount
    End Function
    Public Function IsAccountDisabled(ByVal DE As System.DirectoryServices.DirectoryEntry) As Boolean

        ' Tests bit 2 of userAccountControl. For example, 514 And 2 = 2 gives True, and 512 And 2
        ' = 0 gives False. DE must not be Nothing.
        If (DE.Properties("userAccountControl").Value And ADS_UF_ACCOUNTDISABLE) = ADS_UF_ACCOUNTDISABLE Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns True when the account ends up disabled with msExchUserAccountControl at 2, and False
    ''' with ErrorMessage set otherwise. Objects with neither a home server nor homeMDB are only
    ''' disabled, and the result of DisableUserAccount is not checked on that path.
    ''' </summary>
    Public Function Disable_MBE_WindowsAccount(ByVal de As System.DirectoryServices.DirectoryEntry, ByRef ErrorMessage As String) As Boolean

        'Disable the account
        'set msExchMasterAccountSID=self
        'set msExchUserAccountControl=2
        If de Is Nothing Then
            ' Execution still continues into the Try below with a Nothing entry, so this message
            ' can be overwritten by the exception text from the catch.
            ErrorMessage = "Directory object has been disconnected."
        Else
            Try
                ' RefreshCache reloads the attributes from the directory before they are read, and
                ' a failure to do so is ignored.
                de.RefreshCache()
            Catch
            End Try
        End If
        Try
            ' Both attributes empty means the object has no mailbox, so no Exchange attributes are
            ' written.
            If Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(de, "MsExchHomeServerName", vbCr) = String.Empty AndAlso Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(de, "homeMDB", vbCr) = String.Empty Then
                DisableUserAccount(de, False)
                Return True
            End If
            'If the user account has already been disabled, check it and 
            'make sure the exchange settings have been updated also.
            If IsAccountDisabled(de) = True Then
                'Check to see if the msExchangeMasterAccountSID is set 
                'If so, then ensure reset itapplication is also set
                'do not assume the rest itapplication is correct 
                'based solely on the fact that the msExchMasterAccountSID is set.
                If Ellerix.TORRADORCommon.EllerixADHelperClass.GetProp(de, "msExchMasterAccountSID", False) Is Nothing = False Then
                    ' This early return applies only when the attribute exists and parses as the
                    ' number 2; anything else is overwritten with 2 and committed.
                    If Ellerix.TORRADORCommon.EllerixADHelperClass.GetProp(de, "msExchUserAccountControl", False) Is Nothing = False Then
                        If CDbl(Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(de, "msExchUserAccountControl", vbCr)) = 2 Then
                            Return True
                        End If
                    End If
                    de.Properties("msExchUserAccountControl").Value = 2
                    de.CommitChanges()
                    Return True
                Else
                    Dim tmpErr As String = ""
                    ' An already disabled account without a master account SID gets the fixed
                    ' value from SetMsExchangeMasterAccountSID_Self before
                    ' msExchUserAccountControl is set.
                    If Not SetMsExchangeMasterAccountSID_Self(de, tmpErr) Then
                        ErrorMessage = "Could not set Master Account SID required to disable a mailbox Enabled windows account" & vbCrLf & tmpErr
                        Return False
                    Else
                        de.Properties("msExchUserAccountControl").Value = 2
                        de.CommitChanges()
                        Return True
                    End If
                End If
            Else
                ' For an enabled account, the master SID, when missing, is written and committed
                ' before the account is disabled. A failed disable therefore still leaves the
                ' Exchange attributes set.
                If Ellerix.TORRADORCommon.EllerixADHelperClass.GetProp(de, "msExchMasterAccountSID", False) Is Nothing Then
                    Dim tmpErr As String = ""
                    If Not SetMsExchangeMasterAccountSID_Self(de, tmpErr) Then
                        ErrorMessage = "Could not set Master Account SID required to disable a mailbox Enabled windows account" & vbCrLf & tmpErr
                        Return False
                    Else
                        de.Properties("msExchUserAccountControl").Value = 2
                        de.CommitChanges()
                        If DisableUserAccount(de, False) Then
                            Return True
                        Else
                            ErrorMessage = "Could not disable the windows account.  This account should be disable manually using Active Directory Users and Computers."
                            Return False
                        End If
                    End If
                Else
                    ' In this branch the master SID already exists, and the result of
                    ' DisableUserAccount is ignored, so True is returned even if the Windows
                    ' account stays enabled.
                    de.Properties("msExchUserAccountControl").Value = 2
                    de.CommitChanges()
                    DisableUserAccount(de, False)
                    Return True
                End If
            End If
        Catch ex As Exception
            ErrorMessage = ex.ToString()
            'An exception would indicate that the objectGuid does not exist on the server.
            'This will occur when setting attributes on the wrong server.  Typically, this could occur
            'during testing.  In such a scenario, it is recommended that all "account migrated" accounts 
            'be removed from the test DC and the test be restarted from a know point in time.  see AD unattend for information on how to 
            'revert a difference disk on VirtualBox.
            Try
                de.RefreshCache()
            Catch
            End Try

            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes a fixed byte array to msExchMasterAccountSID and commits immediately. It returns
    ''' False without a message when de is Nothing.
    ''' </summary>
    Public Function SetMsExchangeMasterAccountSID_Self(ByVal de As System.DirectoryServices.DirectoryEntry, ByRef errorMessage As String) As Boolean
        If de Is Nothing Then Return False
        ' The bytes are passed unchanged as the binary attribute value.
        Dim sidvalues As Byte() = {1, 1, 0, 0, 0, 0, 0, 5, 10, 0, 0, 0}

        Try
            de.Properties("msExchMasterAccountSID").Value = sidvalues
            de.CommitChanges()
            Return True
        Catch ex As Exception
            ' RefreshCache reloads the entry from the directory so the failed value does not stay
            ' in the property cache; an exception from RefreshCache itself escapes this method.
            de.RefreshCache()
            errorMessage = ex.ToString
            Return False
        End Try

    End Function
    ''' <summary>
    ''' DontDisable False sets the disable bit and True clears it; an account already in the
    ''' requested state is left unchanged. Returns False after logging when reading or committing
    ''' fails.
    ''' </summary>
    Public Function DisableUserAccount( _
        ByVal De As System.DirectoryServices.DirectoryEntry, _
        ByVal DontDisable As Boolean _
    ) As Boolean

        Try
            Dim accountControl As Object = De.Properties("userAccountControl").Value

            ' userAccountControl is read as Object and combined late-bound, which relies on the
            ' value being numeric.
            If (accountControl And ADS_UF_ACCOUNTDISABLE) <> ADS_UF_ACCOUNTDISABLE Then
                If Not DontDisable Then
                    ' Xor sets the bit only because the test above proved it clear; for example,
                    ' 512 becomes 514.
                    De.Properties("userAccountControl").Value = accountControl Xor ADS_UF_ACCOUNTDISABLE
                End If
            Else
                If DontDisable Then
                    ' And Not clears the bit whatever its state; for example, 514 becomes 512.
                    De.Properties("userAccountControl").Value = accountControl And Not ADS_UF_ACCOUNTDISABLE
                End If
            End If

            ' The commit runs even when no value changed, so an entry that cannot be written
            ' reports False in either state.
            De.CommitChanges()
            Return True
        Catch ex As Exception
            ' Failures are appended to UnhandledExceptions.txt in the application folder, with
            ' "Ellerix" in the stack text replaced by "Application", and reported as False.
            System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", DateAndTime.Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: " & "Migration.MigrateObject" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , -1, CompareMethod.Text) & vbCrLf & vbCrLf)
            Try
                De.RefreshCache()

            Catch

            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Seeds each of the eight protocol settings with its field default only when the stored value
    ''' is empty, then reads all eight back. Values an administrator has already stored are
    ''' therefore kept and override the defaults.
    ''' </summary>
    Public Sub New()
        If HelperClass.ObtainAppSetting("DisableOWA", HelperClass.AppSettingType.Control, "Control", False, "") = String.Empty Then
            HelperClass.PersistAppSetting("DisableOWA", DisableOWA, False, "")
        End If
        If HelperClass.ObtainAppSetting("EnableOWA", HelperClass.AppSettingType.Control, "Control", False, "") = String.Empty Then
            HelperClass.PersistAppSetting("EnableOWA", EnableOWA, False, "")
        End If
        If HelperClass.ObtainAppSetting("DisableOWA2007", HelperClass.AppSettingType.Control, "Control", False, "") = String.Empty Then
            HelperClass.PersistAppSetting("DisableOWA2007", DisableOWA2007, False, "")
        End If
        If HelperClass.ObtainAppSetting("EnableOWA2007", HelperClass.AppSettingType.Control, "Control", False, "") = String.Empty Then
            HelperClass.PersistAppSetting("EnableOWA2007", EnableOWA2007, False, "")
        End If
        If HelperClass.ObtainAppSetting("DisableMapi2007", HelperClass.AppSettingType.Control, "Control", False, "") = String.Empty Then
            HelperClass.PersistAppSetting("DisableMapi2007", DisableMapi2007, False, "")
        End If
        If HelperClass.ObtainAppSetting("EnableMaPI2007", HelperClass.AppSettingType.Control, "Control", False, "") = String.Empty Then
            HelperClass.PersistAppSetting("EnableMaPI2007", EnableMaPI2007, False, "")
        End If

        If HelperClass.ObtainAppSetting("DisableMaPI", HelperClass.AppSettingType.Control, "Control", False, "") = String.Empty Then
            HelperClass.PersistAppSetting("DisableMaPI", DisableMaPI, False, "")
        End If
        If HelperClass.ObtainAppSetting("EnableMaPI", HelperClass.AppSettingType.Control, "Control", False, "") = String.Empty Then
            HelperClass.PersistAppSetting("EnableMaPI", EnableMaPI, False, "")
        End If

        ' The read-back runs after seeding, so every field holds the stored value, and the
        ' protocol methods compare directory values against these strings.
        DisableOWA = CStr(HelperClass.ObtainAppSetting("DisableOWA", HelperClass.AppSettingType.Control, "Control", False, ""))
        EnableOWA = CStr(HelperClass.ObtainAppSetting("EnableOWA", HelperClass.AppSettingType.Control, "Control", False, ""))
        DisableOWA2007 = CStr(HelperClass.ObtainAppSetting("DisableOWA2007", HelperClass.AppSettingType.Control, "Control", False, ""))
        EnableOWA2007 = CStr(HelperClass.ObtainAppSetting("EnableOWA2007", HelperClass.AppSettingType.Control, "Control", False, ""))
        DisableMapi2007 = CStr(HelperClass.ObtainAppSetting("DisableMapi2007", HelperClass.AppSettingType.Control, "Control", False, ""))
        DisableMaPI = CStr(HelperClass.ObtainAppSetting("DisableMaPI", HelperClass.AppSettingType.Control, "Control", False, ""))
        EnableMaPI = CStr(HelperClass.ObtainAppSetting("EnableMaPI", HelperClass.AppSettingType.Control, "Control", False, ""))
        EnableMaPI2007 = CStr(HelperClass.ObtainAppSetting("EnableMaPI2007", HelperClass.AppSettingType.Control, "Control", False, ""))

    End Sub

    ''' <summary>
    ''' Ensures ProtocolSettings holds the MAPI-disable string, replacing a matching enable string
    ''' if present. Exchange2007, Exchange2010OrAbove and Exchange2013 use the 2007-form strings,
    ''' and every other version uses the older form. Any exception, including a failed commit, is
    ''' returned as False.
    ''' </summary>
    Public Function SetDisableMaPI_Exchange2003SP2orAboveOnly(ByVal De As System.DirectoryServices.DirectoryEntry, ByVal ExchangeVersion As Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion) As Boolean
        Try
            ' The attribute is tested through the helper and then opened as a
            ' PropertyValueCollection so that individual values can be removed and added.
            If Not EllerixADHelperClass.GetStringProp(De, "ProtocolSettings", vbCr) = String.Empty Then
                Dim prot_settings As System.DirectoryServices.PropertyValueCollection = De.Properties("ProtocolSettings")
                ' If the helper reports a value but the collection is empty, no value is changed
                ' and the commit below still runs.
                If prot_settings.Count <> 0 Then
                    If ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 AndAlso ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010OrAbove AndAlso ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2013 Then
                        ' An exact match returns True before the commit, so a correctly set object
                        ' is not written again.
                        If prot_settings.Contains(DisableMaPI) Then
                            Return True

                        ElseIf prot_settings.Contains(EnableMaPI) Then
                            prot_settings.Remove(EnableMaPI)
                            prot_settings.Add(DisableMaPI)
                        Else
                            prot_settings.Add(DisableMaPI)
                        End If
                    Else
                        If prot_settings.Contains(DisableMapi2007) Then
                            Return True

                        ElseIf prot_settings.Contains(EnableMaPI2007) Then
                            prot_settings.Remove(EnableMaPI2007)
                            prot_settings.Add(DisableMapi2007)
                        Else
                            prot_settings.Add(DisableMapi2007)
                        End If

                    End If
                End If

            Else    ' No Protocol Settings
                ' With no existing values, the string is added as the first value of the
                ' attribute.
                If ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 AndAlso ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010OrAbove AndAlso ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2013 Then
                    De.Properties("ProtocolSettings").Add(DisableMaPI)
                Else
                    De.Properties("ProtocolSettings").Add(DisableMapi2007)
                End If
            End If


            ' The adds and removes above change only the local property cache until this commit
            ' writes them.
            De.CommitChanges()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Mirrors the MAPI-disable method: it ensures the enable string is present and removes the
    ''' matching disable string, with the same version split and the same early return when the
    ''' value is already present.
    ''' </summary>
    Public Function SetEnableMaPI_Exchange2003SP2orAboveOnly(ByVal De As System.DirectoryServices.DirectoryEntry, ByVal ExchangeVersion As Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion) As Boolean
        Try
            If Not EllerixADHelperClass.GetStringProp(De, "ProtocolSettings", vbCr) = String.Empty Then
                Dim prot_settings As System.DirectoryServices.PropertyValueCollection = De.Properties("ProtocolSettings")
                If prot_settings.Count <> 0 Then
                    If ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 AndAlso ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010OrAbove AndAlso ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2013 Then
                        If prot_settings.Contains(EnableMaPI) Then
                            Return True
                        ElseIf prot_settings.Contains(DisableMaPI) Then
                            prot_settings.Remove(DisableMaPI)
                            prot_settings.Add(EnableMaPI)

                        Else
                            prot_settings.Add(EnableMaPI)

                        End If
                    Else
                        If prot_settings.Contains(EnableMaPI2007) Then
                            Return True
                        ElseIf prot_settings.Contains(DisableMapi2007) Then
                            prot_settings.Remove(DisableMapi2007)
                            prot_settings.Add(EnableMaPI2007)

                        Else
                            prot_settings.Add(EnableMaPI2007)

                        End If

                    End If
                End If
            Else
                If ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 AndAlso ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2010OrAbove AndAlso ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2013 Then
                    De.Properties("ProtocolSettings").Add(EnableMaPI)
                Else
                    De.Properties("ProtocolSettings").Add(EnableMaPI2007)
                End If

            End If


            De.CommitChanges()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Ensures ProtocolSettings holds the OWA-enable string. Unlike the MAPI methods, only
    ''' Exchange2007 selects the 2007-form strings; Exchange2010OrAbove and Exchange2013 get the
    ''' older form here.
    ''' </summary>
    Public Function SetEnableOWA(ByVal De As System.DirectoryServices.DirectoryEntry, ByVal ExchangeVersion As Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion) As Boolean
        Try
            If Not EllerixADHelperClass.GetStringProp(De, "ProtocolSettings", vbCr) = String.Empty Then
                Dim prot_settings As System.DirectoryServices.PropertyValueCollection = De.Properties("ProtocolSettings")
                If prot_settings.Count <> 0 Then
                    ' Only the string for the selected version is removed or added, so a value in
                    ' the other format stays in the collection.
                    If ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 Then
                        If prot_settings.Contains(EnableOWA) Then
                            Return True
                        ElseIf prot_settings.Contains(DisableOWA) Then
                            prot_settings.Remove(DisableOWA)
                            prot_settings.Add(EnableOWA)
                        Else
                            prot_settings.Add(EnableOWA)
                        End If
                    Else
                        If prot_settings.Contains(EnableOWA2007) Then
                            Return True
                        ElseIf prot_settings.Contains(DisableOWA2007) Then
                            prot_settings.Remove(DisableOWA2007)
                            prot_settings.Add(EnableOWA2007)
                        Else
                            prot_settings.Add(EnableOWA2007)
                        End If

                    End If
                End If
            Else
                If ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 Then
                    De.Properties("ProtocolSettings").Add(EnableOWA)
                Else
                    De.Properties("ProtocolSettings").Add(EnableOWA2007)
                End If

            End If


            De.CommitChanges()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Mirrors SetEnableOWA: it swaps or adds the disable string, returns True early when it is
    ''' already present, and returns False on any exception.
    ''' </summary>
    Public Function SetDisableOWA(ByVal De As System.DirectoryServices.DirectoryEntry, ByVal ExchangeVersion As Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion) As Boolean
        Try
            If Not EllerixADHelperClass.GetStringProp(De, "ProtocolSettings", vbCr) = String.Empty Then
                Dim prot_settings As System.DirectoryServices.PropertyValueCollection = De.Properties("ProtocolSettings")
                If prot_settings.Count <> 0 Then
                    If ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 Then
                        If prot_settings.Contains(DisableOWA) Then
                            Return True
                        ElseIf prot_settings.Contains(EnableOWA) Then
                            prot_settings.Remove(EnableOWA)
                            prot_settings.Add(DisableOWA)
                        Else
                            prot_settings.Add(DisableOWA)
                        End If
                    Else
                        If prot_settings.Contains(DisableOWA2007) Then
                            Return True
                        ElseIf prot_settings.Contains(EnableOWA2007) Then
                            prot_settings.Remove(EnableOWA2007)
                            prot_settings.Add(DisableOWA2007)
                        Else
                            prot_settings.Add(DisableOWA2007)
                        End If

                    End If
                End If
            Else
                If ExchangeVersion <> TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion.Exchange2007 Then
                    De.Properties("ProtocolSettings").Add(DisableOWA)
                Else
                    De.Properties("ProtocolSettings").Add(DisableOWA2007)
                End If


            End If


            De.CommitChanges()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Throws for a Nothing entry or an empty trustee. Otherwise it appends one allow-object entry
    ''' to the group's own DACL and commits it. The DACL is not reordered, and any failure is
    ''' rethrown to the caller.
    ''' </summary>
    Public Sub SetGroupManagerACLOnGroup(ByVal De As System.DirectoryServices.DirectoryEntry, ByVal sTrustee As String)
        If De Is Nothing Then
            Throw New NotSupportedException("A valid directory Entry is required")
        End If
        If sTrustee = "" Then
            Throw New NotSupportedException("A valid Trustee value must be provided")

        End If

        Dim objSD As New ActiveDs.SecurityDescriptor
        Dim dacl As New ActiveDs.AccessControlList
        Dim ace As New ActiveDs.AccessControlEntry
        Dim newdacl As New ActiveDs.AccessControlList

        Try
            ' The value is cast to the ADSI SecurityDescriptor, so editing goes through ActiveDs
            ' instead of the .NET security classes.
            objSD = CType(De.Properties("ntSecurityDescriptor").Value, ActiveDs.SecurityDescriptor)

            If Not objSD Is Nothing Then
                newdacl = CType(objSD.DiscretionaryAcl, ActiveDs.AccessControlList)

                ace.Trustee = sTrustee
                ' Mask 32 combined with flag 1 and the ObjectType GUID limits the write right to
                ' the single property that GUID identifies.
                ace.AccessMask = 32 'ADS_RIGHT_DS_WRITE_PROP
                ace.AceFlags = 0
                ace.AceType = ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
                ace.Flags = 1 'ADS_FLAG_OBJECT_TYPE_PRESENT
                ace.ObjectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}"
                ' The entry is appended at the end of the existing list, and a repeated call adds
                ' a duplicate entry.
                newdacl.AddAce(ace)

                objSD.DiscretionaryAcl = newdacl

                ' The modified descriptor must be assigned back to the property and committed;
                ' changing the DACL object alone is not written.
                De.Properties("ntSecurityDescriptor").Value = objSD
                De.CommitChanges()
            Else
                Throw New Exception("Could not read the ntSecurityDescriptor from the group object in order to set the required manager rights.")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Shared probe that a caller can run before the mailbox-permission methods to find out whether
    ''' MailboxRights can be read on this host.
    ''' </summary>
    Public Shared Sub TestExchange2003MailboxRightCDOEXMReady(ByVal De As System.DirectoryServices.DirectoryEntry)

        ' This check is outside the Try, so a Nothing entry reaches the caller as
        ' MissingMemberException instead of the ESM exception.
        If De Is Nothing Then
            Throw New MissingMemberException("A valid DirectoryEntry object is required by this method")
        End If
        Dim objSD As New ActiveDs.SecurityDescriptor


        Try
            ' This only probes, and the descriptor read is discarded. A missing late-bound
            ' MailboxRights member, reported either as MissingMemberException or in the directory
            ' exception text, becomes Ellerix_Exchange_2003_MissingESM.
            objSD = CType(CObj(CType(De.NativeObject, ActiveDs.IADsUser)).MailboxRights, ActiveDs.SecurityDescriptor)
        Catch ex As MissingMemberException
            Throw New Ellerix_Exchange_2003_MissingESM("Missing Microsoft Exchange System Manager (ESM) on this host. The ESM application is required to be installed in order to assign mailbox level permissions")
        Catch ex As System.DirectoryServices.ActiveDirectory.ActiveDirectoryOperationException

            If ex.Message.Contains("Public member 'MailboxRights'") Then
                Throw New Ellerix_Exchange_2003_MissingESM("Missing Microsoft Exchange System Manager (ESM) on this host. The ESM application is required to be installed in order to assign mailbox level permissions")
            Else
                Throw ex
            End If


        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Sub

    ' Add a trustee with full mailbox permissions
    Public Function SetMsExchangeSecurityDescriptor_FullMailboxRights(ByVal De As System.DirectoryServices.DirectoryEntry, ByVal sTrustee As String, ByVal SetAssoc_External As Boolean, ByRef ErrMessage As String) As Boolean
        ' Returns False with no message for a Nothing entry or an empty trustee. Otherwise it
        ' either sets the associated external account or grants the mailbox-rights entry, and then
        ' writes the reordered mailbox DACL through the native ADSI object.
        If De Is Nothing OrElse sTrustee = String.Empty Then Return False
        Try
            Dim dsi As ActiveDs.IADsUser
            Dim objSD As New ActiveDs.SecurityDescriptor
            Dim dacl As New ActiveDs.AccessControlList
            Dim ace As New ActiveDs.AccessControlEntry
            dsi = CType(De.NativeObject, ActiveDs.IADsUser)
            ' MailboxRights is reached late-bound through CObj; hosts without it throw here, and
            ' the exception text is returned in ErrMessage.
            objSD = CType(CObj(dsi).MailboxRights, ActiveDs.SecurityDescriptor)
            dacl = CType(objSD.DiscretionaryAcl, ActiveDs.AccessControlList)

            If SetAssoc_External Then
                ' When a master account SID already exists, the trustee must match its account
                ' name, ignoring case. In that case no new entry is added, and the descriptor is
                ' still reordered and written below.
                If (EllerixADHelperClass.GetProp(De, "msExchMasterAccountSID", False) Is Nothing) = False Then
                    Dim bPropSid As Byte() = EllerixADHelperClass.GetBinaryProp(De, "msExchMasterAccountSID", True)

                    Try
                        ' A SID that cannot be translated is treated as a conflicting existing
                        ' account and returns False.
                        Dim nta As System.Security.Principal.NTAccount = CType(New System.Security.Principal.SecurityIdentifier(bPropSid, 0).Translate(GetType(System.Security.Principal.NTAccount)), System.Security.Principal.NTAccount)

                        If Not sTrustee.Equals(nta.Value, StringComparison.OrdinalIgnoreCase) Then
                            ErrMessage = "Failed to set the Associated External permission on the mailbox because the mailbox already has an Associated External account of " & nta.Value & "."

                            Return False

                        End If
                    Catch ex As Exception
                        ErrMessage = "Failed to set the Associated External permission on the mailbox because the mailbox already has an Associated External account."

                        Return False
                    End Try

                Else
                    'Associated external options invokes some special logic for mailboxes to work.
                    SetAssociatedExternal(De, sTrustee, dacl)
                End If

            Else
                ' All permissions except "associated External Account"
                ' Includes "Full Mailbox Access Rights (Trustee gets these rights" and "Read Permissions (Trustee can read the mailbox permission list
                AddAce(dacl, sTrustee, ADS_RIGHT_DS_CREATE_CHILD, ADS_ACETYPE_ACCESS_ALLOWED, ADS_ACEFLAG_INHERIT_ACE, 0, 0, 0)
            End If


            ' Reordering with bMakeExplicit True clears the inherited bit on every entry, so
            ' inherited entries are written back as explicit ones, and deny entries come before
            ' allow entries. The branch above with no external option adds mask 1 and flag 2
            ' through AddAce.
            dacl = ReorderACL(dacl, True)

            objSD.DiscretionaryAcl = dacl
            ' MailboxRights is assigned late-bound with CallType.Let because the interface exposes
            ' no typed setter. SetInfo on the native object then commits it, not
            ' DirectoryEntry.CommitChanges.
            CallByName(dsi, "MailboxRights", CallType.Let, objSD)
            dsi.SetInfo()
            Return True

        Catch ex As Exception

            ErrMessage = ex.ToString
            Return False

        End Try
    End Function
    ''' <summary>
    ''' General form of the mailbox-permission update: it appends one entry with the caller's mask,
    ''' type, flags and ObjectType, then reorders and writes it like the method above. Pass "0" as
    ''' ObjectType to leave the entry without an object type.
    ''' </summary>
    Public Function SetMsExchangeSecurityDescriptor(ByVal De As System.DirectoryServices.DirectoryEntry, _
            ByVal sTrustee As String, ByVal Mask As Integer, ByVal aceflags As Integer, ByVal flags As Integer, _
            ByVal acetype As Integer, ByVal ObjectType As String, ByRef ErrMessage As String) As Boolean
        If De Is Nothing OrElse sTrustee = String.Empty Then Return False
        Try
            Dim dsi As ActiveDs.IADsUser
            Dim objSD As New ActiveDs.SecurityDescriptor
            Dim dacl As New ActiveDs.AccessControlList
            Dim ace As New ActiveDs.AccessControlEntry
            dsi = CType(De.NativeObject, ActiveDs.IADsUser)
            objSD = CType(CObj(dsi).MailboxRights, ActiveDs.SecurityDescriptor)
            dacl = CType(objSD.DiscretionaryAcl, ActiveDs.AccessControlList)

            ' InheritedObjectType is passed as 0, which converts to "0", so it is never set
            ' through this method.
            AddAce(dacl, sTrustee, Mask, acetype, aceflags, flags, ObjectType, 0)


            ' The same descriptor instance is reassigned with the reordered list before it is
            ' written.
            dacl = ReorderACL(dacl, True)
            objSD.DiscretionaryAcl = dacl
            CallByName(dsi, "MailboxRights", CallType.Let, objSD)
            dsi.SetInfo()
            Return True

        Catch ex As Exception

            ErrMessage = ex.ToString
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Disables the account, writes the trustee's SID to msExchMasterAccountSID with
    ''' msExchUserAccountControl set to 2, then appends to dacl an entry with mask &amp;H10000 + 4 +
    ''' 1 = 65541. The caller writes dacl afterwards, and the two attribute writes are already
    ''' committed before that.
    ''' </summary>
    Private Sub SetAssociatedExternal(ByVal De As System.DirectoryServices.DirectoryEntry, ByVal sTrustee As String, ByVal dacl As ActiveDs.AccessControlList)


        Try
            ' Disabling runs first, so no master account SID or ACE is written when it fails.
            If Not DisableUserAccount(De, False) Then
                Throw New Exception("Could not disable the target windows account.")
            End If

        Catch ex As Exception
            ' The original failure, including the one thrown just above, is kept as the inner
            ' exception of DisableAccountException.
            Throw New DisableAccountException("Could not disable the target windows account.  No attempt will be made to set the mailbox with an Associated External account.", ex)
        End Try


        Dim oSID As ADSSECURITYLib.ADsSID


        Try

            ' A new ADsSID object is created for each call.
            oSID = ADsSID()
            Dim bPropSid As Object
            ' Create the Moveaggregationsid SID
            Dim PropSid As String = "WinNT://" & sTrustee.Replace("\", "/")
            oSID.SetAs(5, PropSid)

            ' Get the SID as a byte array
            bPropSid = oSID.GetAs(0)

            ' write the msExchangeMasterAccountSid
            De.Properties("msExchMasterAccountSID").Value = bPropSid

            De.Properties("msExchUserAccountControl").Value = 2
            ' Both attributes are written by a single commit, so the SID and the account-control
            ' value are saved together or not at all.
            De.CommitChanges()

        Catch ex As Exception
            ' Reloading discards the uncommitted values before the failure is rethrown as
            ' MasterAccountSIDException with the cause as its inner exception.
            De.RefreshCache()

            Throw New MasterAccountSIDException("Could not set msExchangeMasterAccountSid Settings", ex)
        End Try

        ' ACE 1
        AddAce(dacl, sTrustee, &H10000 + 4 + ADS_RIGHT_DS_CREATE_CHILD, ADS_ACETYPE_ACCESS_ALLOWED, ADS_ACEFLAG_INHERIT_ACE, 0, 0, 0)


    End Sub

    ''' <summary>
    ''' Thrown by TestExchange2003MailboxRightCDOEXMReady when MailboxRights cannot be reached, so
    ''' callers can tell this host-level condition apart from directory errors.
    ''' </summary>
    Public Class Ellerix_Exchange_2003_MissingESM
        Inherits System.SystemException
        Public Sub New()
        End Sub
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

End Class
