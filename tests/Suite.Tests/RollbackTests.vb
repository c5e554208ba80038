Imports System.IO
Imports Ellerix.CommonClasses.LDAP
Imports Infragistics.Win.UltraWinListView
Imports Xunit

' 028: the rollback tool finds the source accounts the engine marked as migrated and puts their attributes back.
Public Class RollbackTests
    ''' <summary>
    ''' The test OU sits directly under the source domain, and both tests create and delete it
    ''' whole. Leg is the legacyExchangeDN prefix; the original value is Leg plus the nickname.
    ''' Lists is the configuration container that holds the address lists saved in RBSIAB.
    ''' </summary>
    Const Domain = "DC=source,DC=local", Ou = "OU=RollbackTest," & Domain
    Const Leg = "/o=SourceOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn="
    Const Lists = "CN=Address Lists Container,CN=SourceOrg,CN=Microsoft Exchange,CN=Services,CN=Configuration," & Domain

    ''' <summary>
    ''' Builds one LDIF record for a user in the migrated state that the search looks for. It is
    ''' disabled (514 is 512 plus the disabled flag 2), and its nickname carries MIG$. Its mail
    ''' points to the HasBeenMigratedTo address, its original addresses are kept with a "$" prefix,
    ''' and a MIGRATED: address names the target account. The `other` lines are appended, and the
    ''' trailing blank line ends the record so that records can be concatenated.
    ''' </summary>
    Private Shared Function Migrated(cn As String, nick As String, legSuffix As String, other As String) As String
        Return $"dn: CN={cn},{Ou}
objectClass: user
objectCategory: person
objectCategory: user
cn: {cn}
sAMAccountName: {nick}
displayName: {cn}
userAccountControl: 514
msExchHomeServerName: /o=SourceOrg/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Configuration/cn=Servers/cn=EX1
mailNickname: MIG${nick}
mail: {nick}.HasBeenMigratedTo.Exchange2016@source.local
legacyExchangeDN: {Leg}{nick}{legSuffix}
proxyAddresses: $SMTP:{nick}@source.local
proxyAddresses: $smtp:{nick}.alt@source.local
proxyAddresses: MIGRATED:CN={cn},OU=Staff,DC=target,DC=local
proxyAddresses: SMTP:{nick}.HasBeenMigratedTo.Exchange2016@source.local
{other}

"
    End Function

    ' Searches the source org with the form, checks that the accounts under `under` it lists are the expected ones ("<DN>|<type>"), selects them
    ' and rolls them back (answering Yes); returns the rollback log's path.
    Friend Shared Function SearchAndRollBack(f As ellerix.utils.FrmRollBack, under As String, ParamArray expected() As String) As String
        ' These fields are the source credential selector, the result list, and the group box
        ' whose enabled state the wait loop below treats as the end of the search.
        Dim creds = Field(Of Ellerix.Components.ADCredentialSelector)(f, "_creds2000"), list = Field(Of UltraListView)(f, "_RollBackObjects")
        Dim items = Field(Of Control)(f, "_GBMain_Items")
        f.Show()
        creds.Server = "127.0.0.2" : creds.Account = "SOURCE\Administrator" : creds.Password = "P@ssw0rd"
        Field(Of Button)(f, "_CmdSearchFormItems").PerformClick()
        ' The loop waits up to 30 seconds and pumps messages so the form can finish the search. On
        ' timeout it falls through, and the assertion below fails on the list's contents.
        Dim until = Now.AddSeconds(30)
        While Not items.Enabled AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' This is a function rather than a list so that it is re-read after the rollback. Keys are
        ' matched by their DN suffix, so other accounts in the directory are ignored.
        Dim mine = Function() list.Items.Cast(Of UltraListViewItem).Where(Function(i) i.Key.EndsWith(under)).ToList()
        ' Actual entries are sorted with the default comparer, so `expected` must be passed in
        ' that order. For example, "CN=Rae One…" comes before "CN=Rae Two…".
        Assert.Equal(expected, mine().Select(Function(i) i.Key & "|" & i.SubItems("Type").Value).OrderBy(Function(s) s).ToArray())

        For Each i In mine()
            i.Selected = True
        Next
        ' The answerer replies Yes to the confirmation that the rollback button raises.
        Using New DialogAnswerer("Yes")
            Field(Of Button)(f, "_CmdRollBackSelected").PerformClick()
        End Using
        ' Rolled-back accounts must drop out of the list.
        Assert.Empty(mine())
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Migration Logs", Field(Of String)(f, "Logname"))
    End Function

    ''' <summary>
    ''' Values are joined with "|" after an ordinal sort, so multi-valued attributes compare
    ''' independently of server order. For example, "EOR:FALSE" comes before "RBHFAL:False", and
    ''' "SMTP:" before "smtp:". An attribute with no values reads as "".
    ''' </summary>
    Private Shared Function Read(cn As String, attr As String) As String
        Return String.Join("|", Common.GetStringArray(Common.GetAdObject($"LDAP://127.0.0.2/CN={cn},{Ou}", "SOURCE", "Administrator", "P@ssw0rd"), attr).OrderBy(Function(s) s, StringComparer.Ordinal))
    End Function

    ' Rae One was enabled before migration (EOR:TRUE) and hidden with its address lists saved (RBHFAL:/RBSIAB:);
    ' Rae Two has the "$MIGRATED" suffix and no EOR:TRUE, so its last otherMailbox value must stay.
    <Fact>
    Sub SearchFindsTheMigratedAccountsAndRollBackRestoresThem()
        ' These are the two address list DNs saved in Rae One's RBSIAB value. After the rollback
        ' they read back in ordinal order, All Users before Default Global.
        Dim gal = "CN=Default Global Address List,CN=All Global Address Lists," & Lists, users = "CN=All Users,CN=All Address Lists," & Lists
        Dim f As New ellerix.utils.FrmRollBack
        ' logFile stays Nothing until the rollback returns, so Finally deletes a log only when one
        ' was made.
        Dim logFile As String = Nothing
        Try
            ' The OU record comes first so that its children can be added. The RBSIAB value holds
            ' a CR between the two DNs, which is why it is base64-encoded with "::". The doubled
            ' braces write literal braces into the interpolated string.
            Ldif.Add("127.0.0.2", Domain, $"dn: {Ou}
objectClass: organizationalUnit
ou: RollbackTest

" & Migrated("Rae One", "rb1", "MIGRATED", $"msExchHideFromAddressLists: TRUE
msExchPoliciesExcluded: {{26491CFC-9E50-4857-861B-0CB8DF22B5D7}}
otherMailbox: RBHFAL:False
otherMailbox:: {Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("RBSIAB:" & gal & vbCr & users))}
otherMailbox: EOR:TRUE") & Migrated("Rae Two", "rb2", "$MIGRATED", "otherMailbox: RBHFAL:True
otherMailbox: SRCGUID:11111111-2222-3333-4444-555555555555"))

            logFile = SearchAndRollBack(f, Ou, "CN=Rae One," & Ou & "|InterOrg", "CN=Rae Two," & Ou & "|InterOrg")
            Assert.Contains("Completed rollback of mailbox Rae Two - CN=Rae Two," & Ou, File.ReadAllText(logFile))

            ' The "$"-prefixed addresses come back without the prefix. The MIGRATED: and
            ' HasBeenMigratedTo entries are gone.
            Assert.Equal("SMTP:rb1@source.local|smtp:rb1.alt@source.local", Read("Rae One", "proxyAddresses"))
            Assert.Equal("rb1@source.local", Read("Rae One", "mail"))
            Assert.Equal("rb1", Read("Rae One", "mailNickname"))
            Assert.Equal(Leg & "rb1", Read("Rae One", "legacyExchangeDN"))
            ' RBHFAL:False supplies the hide flag that Rae One had before migration, replacing the
            ' TRUE set by migration.
            Assert.Equal("FALSE", Read("Rae One", "msExchHideFromAddressLists"))
            Assert.Equal(users & "|" & gal, Read("Rae One", "showInAddressBook"))
            ' "" means the attribute was cleared.
            Assert.Equal("", Read("Rae One", "msExchPoliciesExcluded"))
            ' 514 becomes 512 because of EOR:TRUE.
            Assert.Equal("512", Read("Rae One", "userAccountControl"))
            ' RBSIAB is consumed and EOR:TRUE is turned into EOR:FALSE. RBHFAL stays.
            Assert.Equal("EOR:FALSE|RBHFAL:False", Read("Rae One", "otherMailbox"))
            ' Here the "$MIGRATED" suffix is also stripped from legacyExchangeDN.
            Assert.Equal(Leg & "rb2", Read("Rae Two", "legacyExchangeDN"))
            Assert.Equal("RBHFAL:True|SRCGUID:11111111-2222-3333-4444-555555555555", Read("Rae Two", "otherMailbox"))
            ' Without EOR:TRUE the account stays disabled.
            Assert.Equal("514", Read("Rae Two", "userAccountControl"))
        Finally
            ' Cleanup runs even when an assertion fails: the form closes, the whole test OU is
            ' deleted, and the log is removed.
            f.Close()
            Ldif.DeleteTree("127.0.0.2", Domain, Ou)
            If logFile IsNot Nothing Then File.Delete(logFile)
        End Try
    End Sub

    ' Rae Three has only the markers the engine writes (RBHFAL:, EOR:TRUE): the rollback rewrites otherMailbox without committing it
    ' before it re-enables the account, and EOR:TRUE must still end as EOR:FALSE.
    <Fact>
    Sub RollBackOfAnAccountWithOnlyTheEngineMarkersEndsWithEorFalse()
        Dim f As New ellerix.utils.FrmRollBack
        Dim logFile As String = Nothing
        Try
            Ldif.Add("127.0.0.2", Domain, $"dn: {Ou}
objectClass: organizationalUnit
ou: RollbackTest

" & Migrated("Rae Three", "rb3", "MIGRATED", "otherMailbox: RBHFAL:False
otherMailbox: EOR:TRUE"))
            ' The only expected entry is the single account under the OU.
            logFile = SearchAndRollBack(f, Ou, "CN=Rae Three," & Ou & "|InterOrg")

            ' Both checks together show that the re-enable and the EOR:FALSE rewrite both reach
            ' the directory.
            Assert.Equal("512", Read("Rae Three", "userAccountControl"))
            Assert.Equal("EOR:FALSE|RBHFAL:False", Read("Rae Three", "otherMailbox"))
        Finally
            f.Close()
            Ldif.DeleteTree("127.0.0.2", Domain, Ou)
            If logFile IsNot Nothing Then File.Delete(logFile)
        End Try
    End Sub
End Class
