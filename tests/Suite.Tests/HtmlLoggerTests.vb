Imports System.IO
Imports System.Xml.Linq
Imports Ellerix.CommonClasses.Logging.HTML
Imports Xunit

''' <summary>
''' The tests read the log back as XML, where entry rows are the tr elements that have no style
''' attribute.
''' </summary>
Public Class HtmlLoggerTests
    <Fact>
    Sub ARunOfEntriesReadsBackWellFormedAfterTheLogIsReopened()
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".html")
        Dim log As New htmlLogger("HEADER", "Title", file)
        log.LogInfo("Version: 1.2.3.4", True)
        ' Markup characters and an escape character go in, and the read-back expects them as text,
        ' with the escape shown as <1B>.
        log.LogWarning("a <b> & c" & ChrW(27))
        log.LogError("failed", New InvalidOperationException("boom"))
        ' A second logger on the same path adds to the file, and the trailing CRLF does not appear
        ' in the read-back cell.
        Call New htmlLogger("HEADER", "Title", file).LogInfo("again" & vbCrLf)
        ' Each entry row becomes "class:type cell:message cell", and a row without a class gives
        ' an empty first part.
        Dim got = XDocument.Load(file).Descendants("tr").Where(Function(r) r.Attribute("style") Is Nothing).Select(Function(r) $"{r.Attribute("class")?.Value}:{r.Elements("td")(1).Value}:{r.Elements("td")(2).Value}").ToArray
        Assert.Equal(4, got.Length)
        ' The first row has the class sectionStart, matching the True passed to LogInfo.
        Assert.Equal({"sectionStart:Information:Version: 1.2.3.4", "warn:Warning:a <b> & c<1B>"}, got.Take(2))
        Assert.StartsWith("error:Error:failed" & vbLf & vbTab & "EXCEPTION INFO:" & vbLf & "System.InvalidOperationException: boom", got(2))
        Assert.Equal(":Information:again", got(3))
    End Sub

    ' The worker reopens its log on each run; a last row with accented letters (two UTF-8 bytes each) must stay whole.
    <Fact>
    Sub ARowWithAccentedLettersStaysWholeWhenTheLogIsReopened()
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".html")
        Call New htmlLogger("HEADER", "Title", file).LogInfo("Copied mailbox of Hélène Lefèvre, Département Sécurité")
        ' Reopening the file must add the new row after the accented one without damaging it.
        Call New htmlLogger("HEADER", "Title", file).LogInfo("next")
        Dim got = XDocument.Load(file).Descendants("tr").Where(Function(r) r.Attribute("style") Is Nothing).Select(Function(r) r.Elements("td")(2).Value)
        Assert.Equal({"Copied mailbox of Hélène Lefèvre, Département Sécurité", "next"}, got)
    End Sub
End Class
