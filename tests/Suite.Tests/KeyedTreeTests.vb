Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Text
Imports Xunit

Public Class KeyedTreeTests
    ''' <summary>
    ''' Values are written as UTF-8 text: keys, each node's value, and each property value through
    ''' its ToString, so a property reads back only if its text parses again as its type.
    ''' </summary>
    Private Shared ReadOnly Ser As New TreeSerializer(Of String, String)(Function(k) Encoding.UTF8.GetBytes(k), Function(n) Encoding.UTF8.GetBytes(n.Value), Function(n, p, v) Encoding.UTF8.GetBytes(v.ToString))
    ''' <summary>
    ''' Mirrors Ser: each property value is read back as text and turned into the type the stream
    ''' gives with Convert.ChangeType, so 1024L is stored as "1024" and returns as Int64.
    ''' </summary>
    Private Shared ReadOnly De As New TreeDeserializer(Of String, String)(Function(b) Encoding.UTF8.GetString(b), Function(b) Encoding.UTF8.GetString(b), Function(t, p, b) Convert.ChangeType(Encoding.UTF8.GetString(b), t))

    Private Shared Function Dump(t As KeyedTree(Of String, String)) As String
        ' Flattens a tree into one string of path=value entries, each followed by key:value:type
        ' for every property, so a changed property type fails the comparison just as a changed
        ' value does.
        Return String.Join("|", t.IterateNodes.Select(Function(n) n.FullPathString & "=" & n.Value & String.Concat(n.PropertyCollection.Select(Function(p) $" {p.Key}:{p.Value}:{p.Value.GetType.Name}"))))
    End Function

    <Fact>
    Sub ATreeWithNodePropertiesReadsBackEqual()
        ' The case-insensitive comparer must come back with the tree, or the "OWNER" and "SOURCE"
        ' lookups at the end would miss "Owner" and "source".
        Dim tree As New KeyedTree(Of String, String)(StringComparer.OrdinalIgnoreCase)
        tree("Owner") = "ops"
        Dim id = Guid.NewGuid
        Dim staff = tree.AddRootNode("source", "Source org").AddNode("staff", "OU=Staff")
        With staff.AddNode("alice", "Alice Able")
            .Prop("Size") = 1024L : .Prop("When") = #2024-01-02# : .Prop("ID") = id : .Prop("Quota") = 2.5D
        End With
        ' Bob repeats alice's value, Guid and quota, and reuses the tree-level "Owner" key and
        ' value, so the stream carries repeated values.
        With staff.AddNode("bob", "Alice Able")
            .Prop("ID") = id : .Prop("Quota") = 2.5D : .Prop("Owner") = "ops"
        End With
        ' A root with no value must also survive the round trip.
        tree.AddRootNode("target", Nothing)
        Dim sid As Guid, ts As Date
        Dim ms = Ser.Serialize(tree, sid, ts)
        ' The ID that Serialize returns must match the one read back from the stream.
        Assert.Equal(sid, De.GetSerializationID(ms))
        Dim back = De.Deserialize(ms)
        Assert.Equal(Dump(tree), Dump(back))
        Assert.Equal("ops", back("OWNER"))
        Assert.Equal("Source org", back.Item("SOURCE").Value)
    End Sub

    <Fact>
    Sub BackReferencesOfOneStreamDoNotReachTheNext()
        Dim one As New KeyedTree(Of String, String), two As New KeyedTree(Of String, String)
        one.AddRootNode("first", "F")
        two.AddRootNode("a", "dup").AddNode("b", "dup")
        ' The first result is thrown away. Reading it through the same De means anything kept from
        ' that stream would change how the second stream's repeated "dup" is read.
        De.Deserialize(Ser.Serialize(one))
        Assert.Equal("dup", De.Deserialize(Ser.Serialize(two)).Item("a").Node("b").Value)
    End Sub

    <Fact>
    Sub AStreamOfAnotherShapeIsRefused()
        ' A hundred zero bytes are not a serialized tree, so this read must fail.
        Assert.Throws(Of FormatException)(Function() De.Deserialize(New MemoryStream(New Byte(99) {})))
        ' This reader expects Integer keys and is given a stream written with String keys, so it
        ' throws before any of its converters run.
        Dim ints As New TreeDeserializer(Of Integer, String)(Function(b) 0, Function(b) "", Function(t, p, b) Nothing)
        Assert.Throws(Of ArgumentException)(Function() ints.Deserialize(Ser.Serialize(New KeyedTree(Of String, String))))
    End Sub
End Class
