Imports System.Data.DataObjectStore
Imports System.IO
Imports Xunit

''' <summary>
''' Row type kept in the store; the test rows use SourceEntryID as a unique key, and Tag is left at
''' its default value when a row does not set it.
''' </summary>
Public Class DupeRow
    Public Property Subject As String
    Public Property ParentFolderEntryID As String
    Public Property SourceEntryID As String
    Public Property Size As Integer
    Public Property Tag As Guid
End Class

Public Class DataObjectStoreTests
    ' As 025's DupeItemCollection opens its copy-history store.
    Private Shared Function Open(dir As String, ByRef table As DataStore(Of DupeRow)) As StorageGroup
        ' Both tests open "job.dtstg" in a fresh temp folder, so reopening the same folder must
        ' give back the rows and settings written before.
        Dim store = StorageGroup.NewFileBasedStore("job.dtstg", dir, "", True)
        table = store.CreateStore(Of DupeRow)(True)
        ' The index is on SourceEntryID, the key that each Upsert below matches on.
        table.CreateIndex("SourceEntryID", True, True, False)
        Return store
    End Function

    <Fact>
    Sub RowsAreFoundByKeyAndConditionAndSettingsSurviveReopening()
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Directory.CreateDirectory(dir)
        Dim table As DataStore(Of DupeRow) = Nothing
        Dim store = Open(dir, table)
        Dim tag = Guid.NewGuid
        For i = 1 To 4
            ' Rows SRC1 to SRC3 get parent PF1 and SRC4 gets PF2, sizes run 10, 20, 30 and 40, and
            ' only the even rows, SRC2 and SRC4, share tag.
            table.Upsert("SourceEntryID", New DupeRow With {.Subject = "S" & i, .ParentFolderEntryID = If(i < 4, "PF1", "PF2"), .SourceEntryID = "SRC" & i, .Size = i * 10, .Tag = If(i Mod 2 = 0, tag, Guid.NewGuid)})
        Next
        ' SRC3 already exists, so this replaces that row instead of adding one; the count stays 4,
        ' and the new row's Tag is the default, not the earlier one.
        table.Upsert("SourceEntryID", New DupeRow With {.Subject = "S3b", .ParentFolderEntryID = "PF1", .SourceEntryID = "SRC3", .Size = 35})
        Assert.Equal(4, table.Count)
        Assert.Equal("S3b", table.FindObject("SourceEntryID", "SRC3").Subject)
        Assert.False(table.ObjectExists("SourceEntryID", "SRC9"))

        table.Sorting.Add(New Sort("Subject desc"))
        ' Size > 15 with parent PF1 leaves SRC2 (20) and the replaced SRC3 (35), since SRC1 is too
        ' small and SRC4 is under PF2; sorting Subject descending gives S3b, then S2.
        Dim big = table.IterateObjects(table.Where(Function(x) x.Size).IsGreaterThan(15).And(Function(x) x.ParentFolderEntryID)("PF1").EndCondition)
        Assert.Equal({"S3b", "S2"}, big.Select(Function(x) x.Subject).ToArray)
        table.Sorting.Clear()
        ' With sorting cleared, the order is not fixed, so the next assert sorts the keys itself;
        ' SRC3 lost its tag on replacement.
        Dim tagged = table.IterateObjects(table.Where(Function(x) x.Tag)(tag).EndCondition)
        Assert.Equal({"SRC2", "SRC4"}, tagged.Select(Function(x) x.SourceEntryID).OrderBy(Function(s) s).ToArray)

        Dim id = Guid.NewGuid
        store.Setting("StoreID") = id
        ' Disposing and reopening from the same folder checks that the setting and all four rows
        ' persist.
        store.Dispose()
        store = Open(dir, table)
        Assert.Equal(id, CType(store.Setting("StoreID"), Guid))
        Assert.Equal(4, table.Count)
        store.Dispose()
    End Sub

    <Fact>
    Sub TextWithQuotesUnderscoresAndPercentSignsIsFoundByCondition()
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Directory.CreateDirectory(dir)
        Dim table As DataStore(Of DupeRow) = Nothing
        Dim store = Open(dir, table)
        ' "axb" and "500 off" would also match if "_" or "%" acted as wildcards, so each
        ' single-result assert shows these characters match literally.
        For Each s In {"Re: it's done", "a_b", "axb", "50% off", "500 off"}
            table.Upsert("SourceEntryID", New DupeRow With {.Subject = s, .SourceEntryID = "SRC" & s})
        Next
        ' Runs a condition and returns the subjects of the matching rows.
        Dim find = Function(c As Condition(Of DupeRow).__.EndCondition) table.IterateObjects(c).Select(Function(x) x.Subject).ToArray
        Assert.Equal({"Re: it's done"}, find(table.Where(Function(x) x.Subject)("Re: it's done").EndCondition))
        Assert.Equal({"a_b"}, find(table.Where(Function(x) x.Subject)("a_b").EndCondition))
        Assert.Equal({"50% off"}, find(table.Where(Function(x) x.Subject).Contains("0% o").EndCondition))
        ' A regex keeps its options in the query: IgnoreCase finds "Re:" by "^RE:".
        Assert.Equal({"Re: it's done"}, find(table.Where.PropMatch(Function(x) x.Subject, New Text.RegularExpressions.Regex("^RE: IT'S", Text.RegularExpressions.RegexOptions.IgnoreCase)).EndCondition))
        store.Dispose()
    End Sub
End Class
