Imports System.IO
Imports System.Text
Imports Xunit

Public Class EndpointEditorTests
    Private Const Marker As String = "//////////-//////////-//////////"

    <Fact>
    Sub ReloadReadsTheUrlAfterTheMarkerAndApplyOverwritesTheBlock()
        Dim exe = Path.GetTempFileName()
        File.WriteAllBytes(exe, Encoding.Default.GetBytes("MZheader" & Marker & "https://old.example/ep" & Space(2048) & "tail"))
        Using frm As New ProfileManagerEndpointEditor.frmEndpointEditor()
            Field(Of TextBox)(frm, "_txtProfileManagerExe").Text = exe
            Invoke(frm, "btnReload_Click", Nothing, EventArgs.Empty)
            Dim url = Field(Of TextBox)(frm, "_txtURL")
            Assert.Equal("https://old.example/ep", url.Text)

            url.Text = "https://new.example/ep"
            Assert.StartsWith("*", Field(Of Label)(frm, "_lblURL").Text)
            Invoke(frm, "btnApply_Click", Nothing, EventArgs.Empty)
        End Using
        Dim after = File.ReadAllBytes(exe)
        Dim pos = Encoding.Default.GetString(after).IndexOf(Marker) + Marker.Length
        Assert.Equal("https://new.example/ep", Encoding.UTF8.GetString(after, pos, 2048).Trim())
        Assert.EndsWith("tail", Encoding.Default.GetString(after))
    End Sub
End Class
