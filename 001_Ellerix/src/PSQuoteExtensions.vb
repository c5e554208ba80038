' EscapePSQuotes for script text built here (015 holds the same helper in namespace Powershell, whose name would hide Ellerix.Proxies.Powershell in this part).
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

Friend Module PSQuoteExtensions
    <Extension>
    Friend Function EscapePSQuotes(s As String, Optional OuterQuoteChar As Char = "'"c) As String
        If String.IsNullOrEmpty(s) Then Return s
        If OuterQuoteChar = "'"c Then Return Regex.Replace(s, "['\u2018\u2019\u201e\u201f\u201a\u201b]", "$0$0")
        Return Regex.Replace(s, "[\x22\u201c\u201d\u201e\u2018\u2019`$]", "`$0")
    End Function
End Module
