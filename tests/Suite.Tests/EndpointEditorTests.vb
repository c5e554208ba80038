Imports System.IO
Imports System.Text
Imports Xunit

''' <summary>
''' Each test drives frmEndpointEditor through its private controls and click handlers on a temp
''' file, without showing the form.
''' </summary>
Public Class EndpointEditorTests
    Private Const Marker As String = "//////////-//////////-//////////"

    ' Bytes that are not ASCII come before the marker, as in a built executable: the URL's place is a byte offset.
    <Fact>
    Sub ReloadReadsTheUrlAfterTheMarkerAndApplyOverwritesTheBlock()
        Dim exe = Path.GetTempFileName()
        ' Ten header bytes, some above 127, so the marker's place in the file is a byte offset
        ' rather than a character index.
        Dim head As Byte() = {&H4D, &H5A, &H90, 0, &HC3, &HA9, &HE2, &H82, &HAC, &HFF}
        ' The file holds the head, the 32-character marker, the old URL, 2048 spaces and then
        ' "tail".
        File.WriteAllBytes(exe, head.Concat(Encoding.ASCII.GetBytes(Marker & "https://old.example/ep" & Space(2048) & "tail")).ToArray())
        Using frm As New ProfileManagerEndpointEditor.frmEndpointEditor()
            Field(Of TextBox)(frm, "_txtProfileManagerExe").Text = exe
            Invoke(frm, "btnReload_Click", Nothing, EventArgs.Empty)
            Dim url = Field(Of TextBox)(frm, "_txtURL")
            Assert.Equal("https://old.example/ep", url.Text)

            url.Text = "https://new.example/ep"
            ' Editing the URL text puts a "*" before the label's text, which marks a change that
            ' has not been applied yet.
            Assert.StartsWith("*", Field(Of Label)(frm, "_lblURL").Text)
            Invoke(frm, "btnApply_Click", Nothing, EventArgs.Empty)
        End Using
        Dim after = File.ReadAllBytes(exe)
        ' The marker still starts at byte 10 (head.Length), so Apply left the bytes before it
        ' alone.
        Assert.Equal(Marker, Encoding.ASCII.GetString(after, head.Length, Marker.Length))
        ' The new URL starts at byte 10 + 32 = 42, and the 2048 bytes read from there hold it plus
        ' space padding, which Trim removes.
        Assert.Equal("https://new.example/ep", Encoding.UTF8.GetString(after, head.Length + Marker.Length, 2048).Trim())
        ' "tail" still ends the file, so the bytes after the block survive Apply.
        Assert.EndsWith("tail", Encoding.ASCII.GetString(after))
    End Sub

    ' Reloading after the executable was moved away reports it, and the form stays as it was.
    <Fact>
    Sub ReloadingAMovedExecutableReportsIt()
        Dim exe = Path.GetTempFileName()
        File.WriteAllBytes(exe, Encoding.ASCII.GetBytes("MZ" & Marker & "https://old.example/ep" & Space(2048)))
        Using frm As New ProfileManagerEndpointEditor.frmEndpointEditor()
            Field(Of TextBox)(frm, "_txtProfileManagerExe").Text = exe
            Invoke(frm, "btnReload_Click", Nothing, EventArgs.Empty)
            ' The first reload succeeded, so deleting the file now makes the second reload fail on
            ' a path that was valid a moment before.
            File.Delete(exe)
            Using answer As New DialogAnswerer("OK")
                Invoke(frm, "btnReload_Click", Nothing, EventArgs.Empty)
                Assert.StartsWith("Open Failed!", Assert.Single(answer.Seen))
            End Using
            ' The failed reload kept the URL from the first reload.
            Assert.Equal("https://old.example/ep", Field(Of TextBox)(frm, "_txtURL").Text)
        End Using
    End Sub
End Class
