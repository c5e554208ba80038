Imports System.IO
Imports System.Threading
Imports Ellerix.CommonClasses.MailSlots
Imports Xunit

Public Class MailSlotTests
    <Fact>
    Sub MessagesArriveInOrderAndOnlyOneReaderHoldsTheSlot()
        Dim name = "Suite.Tests." & Guid.NewGuid.ToString
        Assert.False(MailSlotWriter.SlotExists(name))
        Dim reader As New MailSlotReader(name) With {.ReturnDataAsString = True}
        Dim got As New List(Of String)
        AddHandler reader.DataStringArrived, Sub(s)
                                                 SyncLock got
                                                     got.Add(s)
                                                 End SyncLock
                                             End Sub
        reader.Start()
        Assert.Throws(Of IOException)(Function() New MailSlotReader(name))

        Dim writer As New MailSlotWriter(name, 1000)
        Assert.True(writer.SlotExists())
        For i = 1 To 5
            Assert.True(writer.WriteData("message " & i, False))
        Next
        For wait = 1 To 100
            If got.Count = 5 Then Exit For
            Thread.Sleep(20)
        Next
        reader.CloseMailSlot()
        Assert.Equal({"message 1", "message 2", "message 3", "message 4", "message 5"}, got)
        Assert.False(writer.SlotExists())
        Assert.False(writer.WriteData("late", False))
    End Sub
End Class
