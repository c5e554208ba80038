' Builds an HTML log from an existing plain-text log as a console test. Main first prepares a
' stylesheet, a script and a short startup snippet, then passes all three to an htmlLogger
' together with a title, a name and an output path. It then replays c:\logtest.txt through that
' logger, grouping lines into entries that start with "[". Each finished entry goes to LogError or
' LogInfo, depending on whether any of its lines mentions "error".
Option Infer On

Imports System.IO
Imports System.Reflection
Imports Ellerix.CommonClasses.Logging

Module modConsoleTest

    Public Sub Main()
        ' Removes the output of an earlier run, so each test begins without an existing
        ' c:\logtest.html.
        If File.Exists("c:\logtest.html") Then File.Delete("c:\logtest.html")
        ' The Failure, Success and Migrating classes match the lastState values that the script
        ' assigns as a summary row's className. The altrow class matches the class that parseTable
        ' gives every other detail row.
        Dim Css As String = ".Failure { background-color:Red; color:White; font-weight: bold}
.Success { background-color:Green; color:White; font-weight: bold}
.Migrating { background-color: White; color:blue; font-weight: bold}
pre {font-family:Arial}
.altrow td {background-color: whitesmoke}"
        ' The script scans the rows of the "detailtable" element, reading the pre text in each
        ' row's third cell. It counts migration, dry-run and failure markers and adds up the
        ' folder sizes and message counts. It also captures source and target paths and servers.
        ' The display name is taken from the page's file name, split at "(" into name and SMTP.
        ' For example, bytesToSize(1536, 3) gives "1.500 KB", and addCommas(1234567) gives
        ' "1,234,567".
        Dim Script As String = "var userDisplayName = unescape(document.location.pathname.substring(document.location.pathname.lastIndexOf(""/"") + 1));
if (userDisplayName.indexOf(""("") > 0) {
    userSMTP = userDisplayName.substring(userDisplayName.indexOf(""("") + 1, userDisplayName.indexOf("")""));
    userDisplayName = userDisplayName.substring(0, userDisplayName.indexOf(""("") - 1);
}
else {
    var userSMTP = """";
}
var srcDN = """";
var tgtDN = """";
var migCount = 0;
var failCount = 0;
var dryRunCount = 0;
var version = """";
var srcEx = """";
var tgtEx = """";
var srcLegDN = """";
var tgtLegDN = """";
var mailboxSize = 0;
var itemCount = 0;
var lastState = """";
            function fillHeader() {
    addSummaryRow(""Display Name:"", userDisplayName);
    addSummaryRow(""SMTP Address:"", userSMTP);
    addSummaryRow(""Migrator Version:"", version);
    addSummaryRow(""Number of Migration Attempts:"", migCount);
    addSummaryRow(""Number of Dry-Run Attempts:"", dryRunCount);
    addSummaryRow(""Number of Failed Attempts:"", failCount);
    addSummaryRow(""Last Migration State:"", lastState).className = lastState;
    addSummaryRow(""Mailbox Size:"", bytesToSize(mailboxSize, 3));
    addSummaryRow(""Mailbox Item Count:"", addCommas(itemCount));
    addSummaryRow(""Source AD Object Path:"", srcDN);
    addSummaryRow(""Source Exchange Server:"", srcEx);
    addSummaryRow(""Source Mailbox DN:"", srcLegDN);
    addSummaryRow(""Target AD Object Path:"", tgtDN);
    addSummaryRow(""Target Exchange Server:"", tgtEx);
    addSummaryRow(""Target Mailbox DN:"", tgtLegDN);
    resizeDetail();
}
function bytesToSize(bytes, precision) {
    var kilobyte = 1024;
    var megabyte = kilobyte * 1024;
    var gigabyte = megabyte * 1024;
    var terabyte = gigabyte * 1024;
    if ((bytes >= 0) && (bytes < kilobyte)) {
        return bytes + ' B';
    } else if ((bytes >= kilobyte) && (bytes < megabyte)) {
        return (bytes / kilobyte).toFixed(precision) + ' KB';
    } else if ((bytes >= megabyte) && (bytes < gigabyte)) {
        return (bytes / megabyte).toFixed(precision) + ' MB';
    } else if ((bytes >= gigabyte) && (bytes < terabyte)) {
        return (bytes / gigabyte).toFixed(precision) + ' GB';
    } else if (bytes >= terabyte) {
        return (bytes / terabyte).toFixed(precision) + ' TB';
    } else {
        return bytes + ' B';
    }
}
function addCommas(nStr) {
    nStr += '';
    x = nStr.split('.');
    x1 = x[0];
    x2 = x.length > 1 ? '.' + x[1] : '';
    var rgx = /(\d+)(\d{3})/;
    while (rgx.test(x1)) {
        x1 = x1.replace(rgx, '$1' + ',' + '$2');
    }
    return x1 + x2;
}
            function parseTable() {
    var dt = document.getElementById(""detailtable"");
    var altrow = false;
    for (var i = 0; i < dt.rows.length; i++) {
        altrow = !altrow;
        var row = dt.rows[i];
        if (altrow) row.className=""altrow"";
        var value = row.cells[2].getElementsByTagName(""pre"")[0].innerHTML;
        var m = value.match(/Version: [0-9]\.[0-9]{1,6}\.[0-9]{1,6}\.[0-9]{1,6}/im);
        if (m) {
            row.className = ""sectionStart"";
            version = m[0];
        }
        if (value.match(/Migration Job has Started/im)) {
            migCount++;
            itemCount = 0;
            mailboxSize = 0;
            lastState = ""Migrating"";
        }
        if (value.match(/!-\s+Starting\s+migration\s+in\s+dry\s+run\s+mode\s+-!/im)) dryRunCount++;
        if (value.match(/Migration Job Failed/im)) {
            failCount++;
            lastState = ""Failure"";
        }
        if (value.match(/Migration Job Completed/im)) lastState = ""Success"";
        if (value.match(/Exchange\s+mailbox\s+provisioned.\s+Mailbox\s+will\s+be\s+returned/im)) {
            if (migCount > 0) migCount-=1;
            if (dryRunCount > 0) dryRunCount-=1;
        }
        if (value.match(/Attempting to bind to Source windows account/im)) srcDN = value.match(/LDAP(.|\n)+/)[0];
        if (value.match(/Attempting to bind to Target windows account/im)) tgtDN = value.match(/LDAP(.|\n)+/)[0];
        if (value.match(/Querying Source Exchange database location/im)) srcEx = value.match(/\\\\[^\\]+/m)[0].replace(""\\\\"", """");
        if (value.match(/Querying Target Exchange database location/im)) tgtEx = value.match(/\\\\[^\\]+/m)[0].replace(""\\\\"", """");
        if (value.match(/Successfully retrieved the mailbox store/im) && srcLegDN == """") {
            srcLegDN = value.match(/\/o=(.|\n)+/im)[0];
            if (dt.rows[i + 1].cells[2].innerHTML.match(/Successfully retrieved the mailbox store/im)[0]) {
                tgtLegDN = dt.rows[i + 1].cells[2].getElementsByTagName(""pre"")[0].innerHTML.match(/\/o=(.|\n)+/im)[0];
            }
        }
        if (value.match(/Current Folder is:/im)) {
            //alert(value);
            var pos = value.search(/Total\s+Size:/im);
            var posL = value.match(/Total\s+Size:/im)[0].length;
            var pos2 = value.search(/ Total\s+Messages:/im);
            var pos2L = value.match(/ Total\s+Messages:/im)[0].length;
            //alert(""'"" + (value.substring(pos + posL, pos2)) + ""'; '"" + (value.substring(pos2 + pos2L)) + ""'"");
            mailboxSize += Number(value.substring(pos + posL, pos2));
            itemCount += Number(value.substring(pos2 + pos2L));
        }
    }
}"
        ' parseTable must run before fillHeader, because the header rows read the counters and
        ' strings that parseTable fills in.
        Dim Code As String = "parseTable();
fillHeader();"
        ' The second argument "LOGTEST" and the Css, Script and Code strings are handed over
        ' unchanged.
        Dim logger As New Ellerix.CommonClasses.Logging.HTML.htmlLogger("---- ==== ELLERIX MIGRATION MANAGER LOG ==== ----", "LOGTEST", "c:\logtest.html", Css, Script, Code)
        Dim logEntry As List(Of String)
        Dim IsError As Boolean
        ' If the text log is missing, no entries are written.
        If File.Exists("c:\logtest.txt") Then
            ' The file is decoded as Unicode (UTF-16), so a file saved in another encoding would
            ' be read incorrectly.
            Dim logLines As String() = File.ReadAllLines("c:\logtest.txt", System.Text.Encoding.Unicode)
            logEntry = New List(Of String)
            ' The extra "[" line acts as a sentinel: it triggers the flush of the last real entry,
            ' and the loop ends before that "[" line itself can be logged.
            For Each line As String In logLines.Concat({"["})
                ' A "[" line only closes the entry collected so far. Lines that come before the
                ' first "[" join the first entry.
                If line.StartsWith("[") AndAlso logEntry.Count > 0 Then
                    If IsError Then
                        ' The entry's lines are joined with CRLF, so a multi-line entry stays one
                        ' log record.
                        logger.LogError(String.Join(vbCrLf, logEntry.ToArray))
                    Else
                        logger.LogInfo(String.Join(vbCrLf, logEntry.ToArray), False)
                    End If
                    logEntry.Clear()
                    ' The error flag is reset per entry, so a single error line does not mark the
                    ' entries that follow it.
                    IsError = False
                End If
                ' Drops everything up to the first "]". For example, "[10:02] Started" is stored
                ' as " Started". A line with no "]" gives IndexOf -1, so Substring(0) keeps the
                ' whole line.
                logEntry.Add(line.Substring(line.IndexOf("]") + 1))
                ' The whole raw line is searched, bracket prefix included, so "error" anywhere in
                ' it, in any case, marks the current entry as an error.
                If line.IndexOf("error", StringComparison.OrdinalIgnoreCase) >= 0 Then IsError = True
            Next
        End If
    End Sub

End Module
