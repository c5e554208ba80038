Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class TokenCacheTests
    <Fact>
    Sub TokensAreKeptPerUserAcrossInstancesAndRemovalPersists()
        ' Points the private shared cache path at a new temporary file. Every TokenCache built
        ' after this reads and writes that file, so the test starts with no stored tokens.
        GetType(TokenCache).GetField("_cacheLocation", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".cache"))
        Dim first As New TokenCache
        Dim expires = Date.UtcNow.AddHours(1)
        first.AddUpdateToken("Alice@source.local", "oid-1", "tid-1", "access-1", "refresh-1", expires)
        first.AddUpdateToken("bob@source.local", "oid-2", "tid-1", "access-2", "refresh-2", expires)
        ' Alice again, in upper case. The lookup ignores case, so this replaces her token
        ' (access-3) instead of adding a third entry, which is why the count is 2. The stored UPN
        ' keeps its first spelling, as the last assertion shows.
        first.AddUpdateToken("ALICE@source.local", "oid-1", "tid-1", "access-3", "refresh-3", expires)
        Dim second As New TokenCache
        Assert.Equal(2, second.Count)
        Assert.Equal(("access-3", expires), (second.Token("alice@SOURCE.local").AuthToken, second.Token("alice@source.local").ExpireDateUTC))
        second.AddUpdateToken("carol@source.local", "oid-3", "tid-1", "access-4", "refresh-4", expires)
        ' Carol was added through second but is found through first, so separate instances see
        ' each other's writes.
        Assert.Equal("carol@source.local", first.Token("carol@source.local")?.UPN)
        Assert.True(second.RemoveToken("BOB@source.local"))
        Assert.Equal({"Alice@source.local", "carol@source.local"}, New TokenCache().Select(Function(t) t.UPN))
    End Sub
End Class
