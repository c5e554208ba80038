Imports System.DirectoryServices
Imports Ellerix.CommonClasses.LDAP
Imports Xunit

' Runs against the directory stand-in (stubs/directory, started by .ci/run).
Public Class LdapTests
    ''' <summary>
    ''' The base of every path these tests bind to on the directory at 127.0.0.2.
    ''' </summary>
    Friend Const SourceDN As String = "DC=source,DC=local"

    ''' <summary>
    ''' Binds as Administrator. AWrongPasswordBindsNothing shows that a failed bind returns Nothing
    ''' rather than throwing.
    ''' </summary>
    Friend Shared Function BindSource() As DirectoryEntry
        Return Common.GetAdObject("LDAP://127.0.0.2/" & SourceDN, "SOURCE", "Administrator", "P@ssw0rd")
    End Function

    <Fact>
    Sub SearchFindsTheMailboxUsersAndSetPropWritesBack()
        Dim root = BindSource()
        Assert.NotNull(root)
        Dim names As New List(Of String)
        ' Person user objects that have homeMDB, that is, the mailbox users. Only sAMAccountName
        ' and objectGUID are loaded.
        Using ds = Common.CreateDirectorySearcher(False, root, SearchScope.Subtree, "(&(objectCategory=person)(objectClass=user)(homeMDB=*))", "sAMAccountName", "objectGUID")
            For Each sr As SearchResult In ds.FindAll()
                names.Add(Common.GetSRStringProp(sr, "sAMAccountName"))
                ' objectGUID comes back as its raw 16-byte binary form.
                Assert.Equal(16, Common.GetSRBinaryProp(sr, "objectGUID").Length)
            Next
        End Using
        ' The names are sorted because the search gives no fixed order.
        Assert.Equal({"alice", "bob", "carol"}, names.OrderBy(Function(n) n).ToArray)

        Dim alice = Common.GetAdObject("LDAP://127.0.0.2/CN=Alice Able,OU=Staff," & SourceDN, "SOURCE", "Administrator", "P@ssw0rd")
        Common.SetProp(alice, "department", "Migration", True)
        ' A second, separate binding, so the check reads the department from the directory and not
        ' from alice's own DirectoryEntry.
        Dim again = Common.GetAdObject("LDAP://127.0.0.2/CN=Alice Able,OU=Staff," & SourceDN, "SOURCE", "Administrator", "P@ssw0rd")
        Assert.Equal("Migration", Common.GetStringProp(again, "department"))
    End Sub

    <Fact>
    Sub AWrongPasswordBindsNothing()
        Assert.Null(Common.GetAdObject("LDAP://127.0.0.2/" & SourceDN, "SOURCE", "Administrator", "wrong"))
    End Sub
End Class
