Imports System.Net
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORMigration.Base
Imports Xunit

' 024 PowerShellHelper: the engine's remote PowerShell session to the target Exchange (PowerShell and directory stand-ins).
Public Class PowerShellHelperTests
    Shared ReadOnly Host As String = If(Environment.GetEnvironmentVariable("ELLERIX_TARGET_IP"), "127.0.0.3")
    Const Domain = "DC=target,DC=local", Dan = "CN=Dan Dunn,OU=Staff," & Domain, Alice = "CN=Alice Able,OU=Staff," & Domain

    Private Shared Function Connected(password As String) As PowerShellHelper
        Dim ps As New PowerShellHelper(Host, New NetworkCredential("Administrator", password, "TARGET"))
        ps.Connect()
        Return ps
    End Function

    Private Shared Function Entry(dn As String) As DirectoryServices.DirectoryEntry
        Return Common.GetAdObject($"LDAP://{Host}/{dn}", "TARGET", "Administrator", "P@ssw0rd")
    End Function

    ' Mailbox creation: Enable-Mailbox on a plain user writes its mailbox into the directory; on a seeded mailbox user
    ' Get-Mailbox hands back the existing mailbox; Disable-Mailbox (the target clean-up) takes it off again.
    <Fact>
    Sub EnableMailboxOnAPlainUserAndReadBackAnExistingOne()
        Using ps = Connected("P@ssw0rd")
            Dim db = ps.GetDatabases().Single()
            Dim errs As String = Nothing
            Try
                ps.MailboxEnableExistingADUser(MigrationOptions.MailboxCreateType.MailboxEnabledUser, Dan, db.Name, "dan", errs)
                Dim user = Entry(Dan)
                Assert.StartsWith("CN=DB01,CN=Databases,", Common.GetStringProp(user, "homeMDB"))
                Assert.Equal("dan", Common.GetStringProp(user, "mailNickname"))
                Assert.Equal("SMTP:dan@target.local", Common.GetStringProp(user, "proxyAddresses"))
            Finally
                Assert.True(ps.RemoveExchangeMailboxFromExistingADUser(Dan))
            End Try
            Dim after = Entry(Dan)
            Assert.False(Common.PropExists(after, "homeMDB") OrElse Common.PropExists(after, "mail") OrElse Common.PropExists(after, "proxyAddresses"))
            Dim existing = ps.MailboxEnableExistingADUser(MigrationOptions.MailboxCreateType.MailboxEnabledUser, Alice, db.Name, "alice", errs)
            Assert.Equal("alice@target.local", existing.Members("PrimarySmtpAddress").Value)
        End Using
    End Sub

    ' Mailbox creation with an alias other than the account name: the mailbox takes that alias and its address.
    <Fact>
    Sub EnableMailboxGivesTheMailboxTheAliasAsked()
        Using ps = Connected("P@ssw0rd")
            Dim errs As String = Nothing
            Try
                ps.MailboxEnableExistingADUser(MigrationOptions.MailboxCreateType.MailboxEnabledUser, Dan, ps.GetDatabases().Single().Name, "dan.dunn", errs)
                Assert.Equal("dan.dunn", Common.GetStringProp(Entry(Dan), "mailNickname"))
                Assert.Equal("SMTP:dan.dunn@target.local", Common.GetStringProp(Entry(Dan), "proxyAddresses"))
            Finally
                ps.RemoveExchangeMailboxFromExistingADUser(Dan)
            End Try
        End Using
    End Sub

    ' Session start: a wrong administrator password fails at Connect.
    <Fact>
    Sub AWrongPasswordFailsAtConnect()
        Assert.Contains("password is incorrect", Assert.ThrowsAny(Of Exception)(Function() Connected("wrong")).Message)
    End Sub
End Class
