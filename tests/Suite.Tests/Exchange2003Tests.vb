Imports System.DirectoryServices
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.Exchange2003
Imports Ellerix.TORRADORCommon
Imports Xunit

' 014: the Exchange 2003 helper the engine (024) holds as _Ex2003Helper, on two accounts of its own in the source directory
' (a mailbox user and a plain user). Its constructor seeds the protocol strings into the program's settings; the ones it adds are removed after.
Public Class Exchange2003Tests
    Implements IDisposable
    Const Domain = "DC=source,DC=local", Ou = "OU=Ex2003Test," & Domain
    ReadOnly Settings As Microsoft.Win32.RegistryKey = HelperClass.GetAppSettingContainerFromRegistry("Control")
    ReadOnly Seeded As String() = Settings.GetValueNames()
    ReadOnly Helper As New Exchange2003Administration

    Sub New()
        Ldif.Add("127.0.0.2", Domain, $"dn: {Ou}
objectClass: organizationalUnit
ou: Ex2003Test

dn: CN=Mbx User,{Ou}
objectClass: user
cn: Mbx User
sAMAccountName: mbxuser
userAccountControl: 512
objectSid:: AQUAAAAAAAUVAAAAVwQAAK4IAAAFDQAAoA8AAA==
homeMDB: CN=DB01,CN=Databases,CN=Exchange Administrative Group (FYDIBOHF23SPDLT),CN=Administrative Groups,CN=SourceOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration,{Domain}

dn: CN=Disabled Mbx,{Ou}
objectClass: user
cn: Disabled Mbx
sAMAccountName: disabledmbx
userAccountControl: 514
msExchMasterAccountSid:: AQEAAAAAAAUKAAAA
homeMDB: CN=DB01,CN=Databases,CN=Exchange Administrative Group (FYDIBOHF23SPDLT),CN=Administrative Groups,CN=SourceOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration,{Domain}

dn: CN=Plain User,{Ou}
objectClass: user
cn: Plain User
sAMAccountName: plainuser
userAccountControl: 512

")
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Ldif.DeleteTree("127.0.0.2", Domain, Ou)
        For Each n In Settings.GetValueNames().Except(Seeded)
            Settings.DeleteValue(n)
        Next
        Settings.Dispose()
    End Sub

    Private Shared Function Entry(cn As String) As DirectoryEntry
        Return Common.GetAdObject($"LDAP://127.0.0.2/CN={cn},{Ou}", "SOURCE", "Administrator", "P@ssw0rd")
    End Function

    ' Disabling the target/source Windows account and enabling it again (DisableUserAccount, IsAccountDisabled): only bit 2 of userAccountControl flips.
    <Fact>
    Sub AnAccountIsDisabledAndEnabledAgain()
        Assert.True(Helper.DisableUserAccount(Entry("Plain User"), False))
        Assert.Equal(514, Common.GetInt32Prop(Entry("Plain User"), "userAccountControl"))
        Assert.True(Helper.IsAccountDisabled(Entry("Plain User")))
        Assert.True(Helper.DisableUserAccount(Entry("Plain User"), True))
        Assert.Equal(512, Common.GetInt32Prop(Entry("Plain User"), "userAccountControl"))
        Assert.False(Helper.IsAccountDisabled(Entry("Plain User")))
    End Sub

    ' Disabling a migrated source account (Disable_MBE_WindowsAccount): a mailbox user gets SELF as master account and
    ' msExchUserAccountControl 2 so its mailbox stays usable; a user without a mailbox is only disabled.
    <Fact>
    Sub AMailboxAccountIsDisabledWithSelfAsMasterAccount()
        Dim err As String = Nothing
        Assert.True(Helper.Disable_MBE_WindowsAccount(Entry("Mbx User"), err), err)
        Dim mbx = Entry("Mbx User")
        Assert.Equal(514, Common.GetInt32Prop(mbx, "userAccountControl"))
        Assert.Equal(2, Common.GetInt32Prop(mbx, "msExchUserAccountControl"))
        Assert.Equal("S-1-5-10", New Security.Principal.SecurityIdentifier(Common.GetBinaryProp(mbx, "msExchMasterAccountSID"), 0).Value)
        Assert.True(Helper.Disable_MBE_WindowsAccount(Entry("Plain User"), err), err)
        Dim plain = Entry("Plain User")
        Assert.Equal(514, Common.GetInt32Prop(plain, "userAccountControl"))
        Assert.Empty(Common.GetBinaryProp(plain, "msExchMasterAccountSID"))
    End Sub

    ' An account already disabled with SELF as master account but no msExchUserAccountControl gets 2 as well.
    <Fact>
    Sub AnAlreadyDisabledMailboxAccountGetsItsExchangeFlagSet()
        Dim err As String = Nothing
        Assert.True(Helper.Disable_MBE_WindowsAccount(Entry("Disabled Mbx"), err), err)
        Assert.Equal(2, Common.GetInt32Prop(Entry("Disabled Mbx"), "msExchUserAccountControl"))
    End Sub

    ' Stopping OWA access on the source mailbox (SetDisableOWA): the enabled HTTP setting is swapped for the disabled one,
    ' and an Exchange 2007 source gets the OWA form added.
    <Fact>
    Sub OwaIsDisabledInTheProtocolSettings()
        Dim mbx = Entry("Mbx User")
        mbx.Properties("protocolSettings").Add("HTTP§1§1§§§§§§")
        mbx.CommitChanges()
        Assert.True(Helper.SetDisableOWA(Entry("Mbx User"), DomainObjects.MigrationType.ExchangeVersion.Exchange2003))
        Assert.Equal({"HTTP§0§1§§§§§§"}, Common.GetStringArray(Entry("Mbx User"), "protocolSettings"))
        Assert.True(Helper.SetDisableOWA(Entry("Plain User"), DomainObjects.MigrationType.ExchangeVersion.Exchange2007))
        Assert.Equal({"OWA§0"}, Common.GetStringArray(Entry("Plain User"), "protocolSettings"))
    End Sub

    ' The source user's SID that the engine stamps on the target as an NTSID: address (GetSidFromDirectoryEntry).
    <Fact>
    Sub TheSourceSidIsReadFromObjectSid()
        Assert.Equal("S-1-5-21-1111-2222-3333-4000", Helper.GetSidFromDirectoryEntry(Entry("Mbx User")).Value)
        Assert.Null(Helper.GetSidFromDirectoryEntry(Entry("Plain User")))
    End Sub
End Class
