' Writes a log as a self-contained HTML page that a browser can reload to see new entries. The
' constructor builds the page skeleton with LINQ to XML, creates the file when needed, and
' measures how many bytes from the end of the file a marker comment sits. Each entry is then
' written by seeking to that offset, writing a new table row and rewriting the fixed tail after
' it, so the page stays complete after every write. The public Log methods feed LogEntry, which
' formats and escapes the row, and WriteLogEntry, which does the file write with a short retry on
' sharing violations. The state carried between calls is the tail text and its byte length.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Ellerix.CommonClasses.Logging
Imports Ellerix.TORRADORCommon

Public Class htmlLogger
    ''' <summary>
    ''' Byte distance from the end of the file back to the marker comment. It starts at 1 so the
    ''' constructor's first read covers only the last byte, then grows in steps of 100 until the
    ''' marker is in view.
    ''' </summary>
    Private _detailInsertPos As Integer = 1
    ''' <summary>
    ''' Text rewritten after every new row, starting at the marker. The constructor replaces this
    ''' default with the exact bytes it finds in the file, so rows keep landing before the closing
    ''' table tag.
    ''' </summary>
    Private _detailInsertTail As String = "<!--\\\\--></table></div></body><script type=""text/javascript"">" & vbCrLf &
                                            "document.getElementById(""detail"").scrollTop = document.getElementById(""detail"").scrollHeight;" & vbCrLf &
                                             "runAfterLoad();" & vbCrLf &
                                            "</script></html>"
    Private logFilePath As String = ""
    Private logTitle As String = ""
    Private summary As XElement
    Private detail As XElement = New XElement("table",
                                                New XAttribute("id", "detail"),
                                                New XComment("\\\\")
                                             )
    ''' <summary>
    ''' Template for one detail row: timestamp, entry type and message cells. The ts and type
    ''' classes pick up the widths and colours set in the page's CSS.
    ''' </summary>
    Private detailRow As XElement = New XElement("tr",
                                                    New XElement("td", New XAttribute("class", "ts"), ""),
                                                    New XElement("td", New XAttribute("class", "type"), ""),
                                                    New XElement("td", New XAttribute("class", "msg"), "")
                                                 )
    Private body As XElement = New XElement("div",
                                                New XAttribute("id", "main"),
                                                summary,
                                                detail
                                            )
    Private root As XElement = New XElement("html", "")
    Public Sub New(ByVal LogHeaderText As String, ByVal Title As String, ByVal LogFile As String, Optional ByVal additionalCSS As String = "",
                    Optional ByVal additionalJavascript As String = "", Optional ByVal javascriptAfterLoad As String = "")
        logTitle = Title
        logFilePath = LogFile

        ' Skeleton page: a summary area with a reload button, the header text and an empty
        ' summarytable that addSummaryRow can fill, then a scrolling detail div whose header is
        ' moved by setHeader on scroll. The XComment inside detailtable is the marker every row is
        ' inserted before, and the script after the body calls runAfterLoad once the page is
        ' parsed.
        root = New XElement("html",
                        New XElement("head",
                            New XElement("title", logTitle),
                            New XElement("style", "
                                        .error td { background-color:Red; color:white}
                                        .warn td  { background-color:yellow; color:#8B4513}
                                        .type {min-width:100px}
                                        table {font-family:""Arial""; border-width:0; padding:0; margin:0; border-spacing:0}
                                        #detailTable {width:200%;table-layout:fixed}
                    					#detailHeaderTable {width:200%;table-layout:fixed}
                                        .sectionStart td { background-color:#6495ED;color:white}
                                        .ts {color:blue; min-width:200px}
                                        td {vertical-align:top; padding:0; border-width:0}
                                        body {margin:0px; border-width:0px; padding:0px 0px 0px 0px}
                                        //AdditionalCSS
                                "),
                            New XElement("script", New XAttribute("type", "text/javascript"), "
                                var st = document.getElementById(""summarytable"");

                                //AdditionalJavascript

                                function resizeDetail() {
                                    //document.getElementById(""detail"").style.height = (window.innerHeight - document.getElementById(""summary"").offsetHeight) + ""px""; 
                                    document.getElementById(""detail"").style.height = (document.body.clientHeight - document.getElementById(""summary"").offsetHeight) + ""px"";
                                    setHeader(document.getElementById(""detail""));
                                }
                                function addSummaryRow(label, value) {
                                    if (st == null) st = document.getElementById(""summarytable"");
                                    var newrow = st.insertRow(-1);
                                    newrow.insertCell(-1).innerHTML = label;
                                    newrow.insertCell(-1).innerHTML = value;
                                    return newrow;
                                }
                                function runAfterLoad(){
                                    //RunAfterLoad
                                    document.getElementById(""detail"").scrollTop = document.getElementById(""detail"").scrollHeight;
                                }
                                function setHeader(detailDiv){
                                    document.getElementById(""detailHeader"").style.top = (detailDiv.scrollTop -2) + 'px';                                    
                                }
                            ")
                        ),
                        New XElement("body", New XAttribute("onresize", "resizeDetail()"),
                                     New XElement("div", New XAttribute("id", "summary"), New XAttribute("style", "position: relative; width:100%"),
                                                     New XElement("div", New XAttribute("style", "position:absolute;z-order:4;top:0px;border:solid 1 white;color:white;cursor:pointer;font-family:Arial;background-color:#6495ED;font-size:smaller"),
                                                                  New XAttribute("onclick", "window.location.reload()"), "Click here to reload"),
                                                     New XElement("div", New XAttribute("style", "background-color:Black;color:White; font-weight: bold; width:100%; text-align:center"), LogHeaderText),
                                                     New XElement("table", New XAttribute("id", "summarytable"), New XAttribute("style", "font-size:xx-small"), "")
                                                 ),
                                     New XElement("div", New XAttribute("id", "detail"), New XAttribute("style", "height:100%;width:100%;overflow:auto"), New XAttribute("onscroll", "setHeader(this);"),
                                        New XElement("div", New XAttribute("id", "detailHeader"), New XAttribute("style", "position:relative;width:100%;top:0px;z-index:1"),
                                            New XElement("table", New XAttribute("id", "detailHeaderTable"),
                                                New XElement("colgroup",
                                                    New XElement("col", New XAttribute("id", "htime"), New XAttribute("style", "width:200px")),
                                                    New XElement("col", New XAttribute("id", "htype"), New XAttribute("style", "width:100px")),
                                                    New XElement("col", New XAttribute("id", "hdata"), New XAttribute("style", "width:100%"))
                                                    ),
                                                New XElement("tr", New XAttribute("style", "background-color:Gray; color:White"),
                                                    New XElement("td", New XAttribute("style", "min-width:200px"), "TimeStamp"),
                                                    New XElement("td", New XAttribute("style", "min-width:100px"), "Event Type"),
                                                    New XElement("td", "Event Message (the most recent event is at the bottom)")
                                                )
                                            )
                                        ),
                                        New XElement("div", New XAttribute("style", "height:20px"), New XElement("p")),
                                        New XElement("table", New XAttribute("id", "detailtable"),
                                            New XElement("colgroup",
                                                New XElement("col", New XAttribute("id", "time"), New XAttribute("style", "width:200px")),
                                                New XElement("col", New XAttribute("id", "type"), New XAttribute("style", "width:100px")),
                                                New XElement("col", New XAttribute("id", "data"), New XAttribute("style", "width:100%"))
                                                ),
                                            New XComment("\\\\")
                                        )
                                     )
                        ),
                        New XElement("script", New XAttribute("type", "text/javascript"), "
                            runAfterLoad();
                        ")
                    )

        ' An existing file at least as long as the fresh template is kept, so several runs append
        ' to the same page. The length checked is the template before the placeholder
        ' replacements.
        If Not (File.Exists(LogFile)) OrElse New FileInfo(LogFile).Length < root.ToString().Length Then
            ' The replacements run on the serialized text, so the caller's CSS and JavaScript go
            ' in verbatim, without the escaping XElement applies to text content.
            File.WriteAllText(LogFile, root.ToString.Replace("//AdditionalCSS", additionalCSS).Replace("//AdditionalJavascript", additionalJavascript).Replace("//RunAfterLoad", javascriptAfterLoad))
        End If

        ' Locate the detail insertion position
        Using fs = New FileStream(LogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' FileShare.ReadWrite lets this read go ahead while another writer has the file open.
            ' The seek is in bytes from the end, so the window covers only the tail of the page.
            fs.Position = fs.Length - _detailInsertPos
            Using sr = New StreamReader(fs)
                Dim data As New Text.StringBuilder
                data.Length = 0
                data.Append(sr.ReadToEnd)
                ' Each pass rereads the whole window from its start to the end of the file.
                ' Example: with a 250-byte tail the windows are 1, 101, 201 and 301 bytes, and the
                ' fourth contains the marker.
                Do While data.ToString.IndexOf("<!--\\\\-->") = -1
                    Console.WriteLine(data.ToString)
                    _detailInsertPos += 100
                    ' If the marker is never found the constructor returns here, leaving the
                    ' position at zero, so rows and the tail at its field default go at the end.
                    If _detailInsertPos >= sr.BaseStream.Length Then
                        _detailInsertPos = 0
                        Exit Sub
                    End If
                    sr.BaseStream.Position = sr.BaseStream.Length - _detailInsertPos
                    data.Length = 0
                    data.Append(sr.ReadToEnd)
                Loop
                ' The tail is everything from the marker to the end of the file, including the
                ' closing tags and the trailing script.
                _detailInsertTail = data.ToString.Substring(data.ToString.IndexOf("<!--\\\\-->"))
                ' The marker's distance from the end is the UTF-8 byte count of the tail, the text
                ' from the marker onward.
                _detailInsertPos = Text.Encoding.UTF8.GetByteCount(_detailInsertTail)
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' SectionStart gives the row the sectionStart class, shown with a blue background.
    ''' </summary>
    Public Sub LogInfo(ByVal message As Object, Optional ByVal SectionStart As Boolean = False)
        Me.LogEntry(CStr(message), LogEntryType.Information, SectionStart)
    End Sub
    Public Sub LogWarning(ByVal message As Object)
        Me.LogEntry(CStr(message), LogEntryType.Warning, False)
    End Sub
    Public Sub LogError(ByVal message As Object)
        Me.LogEntry(CStr(message), LogEntryType.Error, False)
    End Sub
    Public Sub LogError(ByVal message As String, ByVal ex As Exception)
        ' Each line of the exception text is indented by two tabs so it reads as a block under the
        ' message inside the row's pre element.
        Me.LogEntry(message + vbCrLf + vbTab + "EXCEPTION INFO:" + vbCrLf + ex.ToString.Replace(vbCrLf, vbCrLf + vbTab + vbTab), LogEntryType.Error, False)
    End Sub
    Public Sub LogDebug(ByVal message As Object, Optional ByVal SectionStart As Boolean = False)
        Me.LogEntry(CStr(message), LogEntryType.Debug, SectionStart)
    End Sub

    ''' <summary>
    ''' Builds one row as markup and hands it to WriteLogEntry. Error and Warning rows get coloured
    ''' classes, Debug and Information rows get none unless they start a section.
    ''' </summary>
    Private Sub LogEntry(ByVal message As String, ByVal type As LogEntryType, ByVal SectionStart As Boolean)
        ' Copying the template leaves detailRow untouched for later entries.
        Dim newRow As XElement = New XElement(Me.detailRow)
        ' The sortable format yields yyyy-MM-ddTHH:mm:ss in local time.
        newRow.Elements("td")(0).Value = Date.Now.ToString("s")

        Dim data As XElement = newRow.Elements("td")(2)
        ' Only one trailing CRLF is removed; XMLEscape trims any remaining surrounding whitespace.
        If message.EndsWith(vbCrLf) Then message = message.Substring(0, message.Length - 2)
        message = XMLEscape(message)
        ' A comment placeholder is used because setting Value would escape the ampersands of the
        ' entities XMLEscape already produced. The escaped text is put in as raw text after
        ' serialization instead.
        data.ReplaceNodes(New XComment("message"))

        With newRow
            .Elements("td")(1).Value = type.ToString 'logtype
            ' Debug falls through with no class, like Information.
            Select Case type
                Case LogEntryType.Error
                    .SetAttributeValue("class", "error")
                Case LogEntryType.Warning
                    .SetAttributeValue("class", "warn")
                Case LogEntryType.Information
                    'Do nothing on purpose.
            End Select
            ' This runs after the type switch, so a section start overrides the error or warn
            ' class.
            If SectionStart Then
                .SetAttributeValue("class", "sectionStart")
            End If
        End With
        ' The pre element keeps the message's line breaks and tabs when shown in the browser.
        Me.WriteLogEntry(newRow.ToString.Replace("<!--message-->", "<pre>" + message + "</pre>"))
    End Sub

    ''' <summary>
    ''' Returns text that can be dropped raw into the page. Characters that would break the markup
    ''' become entities or visible hex codes, and the result is trimmed.
    ''' </summary>
    Private Function XMLEscape(ByVal text As String) As String
        'Replaces illegal characters for XML. Unicode character 0x09 (TAB) can be inserted.
        Dim newText As New Text.StringBuilder(text)
        Dim unicode As Integer
        ' Walking from the end means each replacement only shifts characters already handled, so
        ' index i stays valid for the rest of the string.
        For i As Integer = newText.Length - 1 To 0 Step -1
            unicode = AscW(newText.Chars(i))
            ' Control characters other than tab, LF and CR become a visible hex code: character
            ' 0x01 turns into &lt;01&gt;, shown as <01>.
            If unicode < &H20 AndAlso unicode <> &H9 AndAlso unicode <> &HA AndAlso unicode <> &HD Then
                newText.Remove(i, 1)
                newText.Insert(i, "&lt;" & unicode.ToString("X2") & "&gt;", 1)
            ElseIf ChrW(unicode) = "<"c Then
                newText.Remove(i, 1)
                newText.Insert(i, "&#" & unicode & ";", 1)
            ElseIf ChrW(unicode) = ">"c Then
                newText.Remove(i, 1)
                newText.Insert(i, "&#" & unicode & ";", 1)
            ElseIf ChrW(unicode) = "&" Then
                newText.Remove(i, 1)
                newText.Insert(i, "&#" & unicode & ";", 1)
            ElseIf unicode > &HD7FF AndAlso unicode < &HE000 Then
                newText.Remove(i, 1)
                newText.Insert(i, "&lt;" & unicode.ToString("X4") & "&gt;", 1)
            ElseIf unicode > &HFFFD AndAlso unicode < &H10000 Then
                newText.Remove(i, 1)
                newText.Insert(i, "&lt;" & unicode.ToString("X6") & "&gt;", 1)
            ElseIf unicode > &H10FFFF Then
                newText.Remove(i, 1)
                newText.Insert(i, "&lt;" & unicode.ToString("X8") & "&gt;", 1)
            ElseIf unicode > 255 Then
                newText.Remove(i, 1)
                newText.Insert(i, "&#" & unicode & ";", 1)
            End If
        Next

        ' Char.IsWhiteSpace also matches tab, CR and LF, so leading indentation and blank lines at
        ' either end are dropped.
        While newText.Length <> 0 AndAlso Char.IsWhiteSpace(newText.Chars(0))
            newText.Remove(0, 1)
        End While
        While newText.Length <> 0 AndAlso Char.IsWhiteSpace(newText.Chars(newText.Length - 1))
            newText.Remove(newText.Length - 1, 1)
        End While
        Return newText.ToString
    End Function

    ''' <summary>
    ''' Overwrites the old tail with the new row followed by the same tail, so the file grows by
    ''' exactly the row's bytes. Because the position is measured from the end, rows appended by
    ''' another writer still leave the marker at the same distance from the end.
    ''' </summary>
    Private Sub WriteLogEntry(ByVal newRow As String)
        Dim fileLockedCount As Integer = 0
        Do
            Try
                ' The write happens inside a EllerixMutex named from the log file name without its
                ' extension.
                Using logMutex As New EllerixMutex(Path.GetFileNameWithoutExtension(logFilePath))
                    ' FileShare.Read lets a browser or another logger's constructor read the page
                    ' during the write.
                    Using fs = New FileStream(logFilePath, FileMode.Open, FileAccess.ReadWrite, FileShare.Read)
                        ' Writing starts at the marker. Row plus tail is always longer than the
                        ' tail it overwrites, so no truncation is needed.
                        fs.Position = fs.Length - _detailInsertPos
                        ' StreamWriter writes UTF-8 without a byte order mark, matching the UTF-8
                        ' byte counts used for the offset. Disposing it also closes the file
                        ' stream.
                        Using sw = New StreamWriter(fs)
                            sw.Write(newRow)
                            sw.Write(_detailInsertTail)
                        End Using
                        ' After the fallback where the offset is zero, this makes the next row
                        ' overwrite the tail just appended instead of following it.
                        _detailInsertPos = Text.Encoding.UTF8.GetByteCount(_detailInsertTail)
                    End Using
                End Using
            Catch ex As IOException
                ' At most five retries 50 ms apart, so up to six attempts in all. Exceptions that
                ' are not IOException skip both the retry and the diagnostic file.
                If IsFileLocked(ex) AndAlso fileLockedCount < 5 Then
                    fileLockedCount += 1
                    Thread.Sleep(50)
                    Continue Do
                Else
                    Try
                        ' Failure details go to a text file in the application directory, with a
                        ' fixed namespace prefix in the stack trace replaced, case-insensitively,
                        ' by Application.
                        File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") +
                                           ":: " & System.Diagnostics.Process.GetCurrentProcess().ProcessName & " - Current Method: htmlLogger.WriteLogEntry" & vbCrLf & vbTab &
                                           ex.Message & vbCrLf &
                                           Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
                    Catch
                        'If writing the diagnostic file fails as well, ignore it and throw the original exception.
                    End Try
                    ' A bare Throw rethrows the original IOException with its stack trace intact.
                    Throw
                End If
            End Try
            ' Reached only after a successful write; retries jump back to Do through Continue Do.
            Exit Do
        Loop
    End Sub
    Private Function IsFileLocked(ByVal exception As IOException) As Boolean
        ' The low 16 bits of the HRESULT hold the Win32 error code, for example 0x80070020 gives
        ' 32. The codes 32 and 33 are the Win32 sharing and lock violations.
        Dim errorCode As Integer = Marshal.GetHRForException(exception) And ((1 << 16) - 1)
        Return errorCode = 32 OrElse errorCode = 33
    End Function
End Class
