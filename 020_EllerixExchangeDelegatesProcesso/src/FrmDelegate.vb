' Main form: resolves the folder and send-on-behalf delegates of the package's mailboxes (HASDELEG/HASSOBD markers) and lists the ambiguous and unresolvable ones.
Imports System.DirectoryServices
Imports System.Text.RegularExpressions
Imports Ellerix.CommonClasses.Exchange.Migration
Imports Ellerix.ExchangeDelegatesProcessor.Ellerix.CommonClasses.Exchange.Migration

Public Class FrmDelegate
    Inherits Form
    ''' <summary>
    ''' Must be set before the form is shown, because Shown starts ResolvePackage at once; Nothing
    ''' or an empty RootDirectoryEntryPath only logs a message.
    ''' </summary>
    Public infopkg As DelegateResolverInstructionPackage
    ''' <summary>
    ''' The constructor adds the columns in the order AddAmbiguous passes its values, because
    ''' Rows.Add fills by position.
    ''' </summary>
    Public ReadOnly Ambiguous As New DataTable("ambiguousDelegates")
    ''' <summary>
    ''' Holds "mailbox: x500" entries that are mirrored into lstUnresolvable; its Count feeds the
    ''' closing log line.
    ''' </summary>
    Public ReadOnly Unresolvable As New List(Of String)
    Private ReadOnly txtLog As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill}
    Private ReadOnly grdAmbiguous As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .DataSource = Ambiguous}
    Private ReadOnly lstUnresolvable As New ListBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        For Each c In {"mailbox", "windowsdn", "legacyexchangedn", "x500searchedfor", "delegaterights"}
            Ambiguous.Columns.Add(c)
        Next
        Text = "Delegate Resolution"
        Size = New Size(900, 600)
        Dim split As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        Dim lists As New SplitContainer With {.Dock = DockStyle.Fill}
        Controls.Add(split)
        split.Panel1.Controls.Add(txtLog)
        split.Panel2.Controls.Add(lists)
        split.SplitterDistance = 330
        lists.SplitterDistance = 560
        lists.Panel1.Controls.Add(grdAmbiguous)
        ' The Top label is added after the Fill grid, so WinForms docks the label first and the
        ' grid fills the space below it.
        lists.Panel1.Controls.Add(New Label With {.Text = "Ambiguous delegates", .Dock = DockStyle.Top})
        lists.Panel2.Controls.Add(lstUnresolvable)
        lists.Panel2.Controls.Add(New Label With {.Text = "Unresolvable delegates", .Dock = DockStyle.Top})
    End Sub

    Private Sub FrmDelegate_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If My.Application.IsOem Then Icon = My.Resources.NP_Icon
        Text = Global.Ellerix.TORRADORCommon.EnumAndConstant.CompnayName(My.Application.IsOem) & " " & Text
        ' Resolution runs on a pool thread so the window stays responsive; ResolvePackage catches
        ' its own exceptions and reports them in the log.
        Threading.Tasks.Task.Run(Sub() ResolvePackage())
    End Sub

    Private Sub Log(msg As String)
        ' BeginInvoke does not wait, so the worker keeps going while the line is appended on the
        ' UI thread.
        If InvokeRequired Then BeginInvoke(Sub() Log(msg)) : Return
        txtLog.AppendText(Now.ToString("T") & "  " & msg & vbCrLf)
    End Sub

    Private Sub AddAmbiguous(mailbox As String, windowsDN As String, legDN As String, searched As String, rights As String)
        ' Invoke waits, so each row is in the grid-bound table before the worker reads Rows.Count
        ' for the final log line.
        If InvokeRequired Then Invoke(Sub() AddAmbiguous(mailbox, windowsDN, legDN, searched, rights)) : Return
        Ambiguous.Rows.Add(mailbox, windowsDN, legDN, searched, rights)
    End Sub

    Private Sub AddUnresolvable(mailbox As String, x500 As String)
        If InvokeRequired Then Invoke(Sub() AddUnresolvable(mailbox, x500)) : Return
        Unresolvable.Add(mailbox & ": " & x500)
        lstUnresolvable.Items.Add(mailbox & ": " & x500)
    End Sub

    ' Runs on a worker thread (and from tests): every mailbox under the package's directory root that the engine marked.
    Public Sub ResolvePackage()
        Try
            If infopkg Is Nothing OrElse String.IsNullOrEmpty(infopkg.RootDirectoryEntryPath) Then
                Log("The package names no directory to search; Office 365 tenant delegates are resolved through the tenant proxy, which this package does not reach.")
                Return
            End If
            ' The O365 pattern binds with AuthUsername as given; otherwise the user name is
            ' prefixed as Domain\User.
            Dim user As String = If(infopkg.IsNewO365Pattern, infopkg.AuthUsername, infopkg.AuthDomainName & "\" & infopkg.AuthUsername)
            Dim root As New DirectoryEntry(infopkg.RootDirectoryEntryPath, user, infopkg.AuthPassword, AuthenticationTypes.Secure)
            ' With no MAPI account, or with the O365 pattern, Nothing is passed as the credentials
            ' to Logon.
            Dim creds As Net.NetworkCredential = If(String.IsNullOrEmpty(infopkg.MAPIAccount) OrElse infopkg.IsNewO365Pattern, Nothing, New Net.NetworkCredential(infopkg.MAPIAccount, infopkg.MAPIPassword))
            Using ds As New DirectorySearcher(root, "(|(proxyAddresses=HASDELEG:*)(proxyAddresses=HASSOBD:*))", {"distinguishedName", "displayName", "legacyExchangeDN", "msExchHomeServerName", "proxyAddresses"}, SearchScope.Subtree)
                ' A nonzero PageSize turns on paged searching, so results beyond the server's size
                ' limit are still returned.
                ds.PageSize = 500
                Dim found = ds.FindAll()
                ' Holds one DelegateMigration per home server DN, compared ignoring case; it is
                ' shared by all mailboxes on that server and disposed after the loop.
                Dim sessions As New Dictionary(Of String, DelegateMigration)(StringComparer.OrdinalIgnoreCase)
                Log("Mailboxes marked for delegate resolution: " & found.Count)
                For Each r As SearchResult In found
                    Dim name As String = CStr(r.Properties("displayName").Cast(Of Object).FirstOrDefault())
                    Dim proxies = r.Properties("proxyAddresses").Cast(Of Object).Select(Function(p) CStr(p)).ToList()
                    ' A mailbox with both markers goes through folder delegates first, then
                    ' send-on-behalf.
                    If proxies.Any(Function(p) p.StartsWith("HASDELEG:", StringComparison.OrdinalIgnoreCase)) Then ResolveFolderDelegates(r, name, root, creds, sessions)
                    If proxies.Any(Function(p) p.StartsWith("HASSOBD:", StringComparison.OrdinalIgnoreCase)) Then ResolveSendOnBehalf(r.GetDirectoryEntry(), name, root)
                Next
                For Each dm In sessions.Values
                    dm.Dispose()
                Next
            End Using
            Log("Done. Ambiguous: " & Ambiguous.Rows.Count & ", unresolvable: " & Unresolvable.Count)
        Catch ex As Exception
            Log("Delegate resolution stopped: " & ex.Message)
        End Try
    End Sub

    Private Sub ResolveFolderDelegates(r As SearchResult, name As String, root As DirectoryEntry, creds As Net.NetworkCredential, sessions As Dictionary(Of String, DelegateMigration))
        Dim serverDN As String = If(CStr(r.Properties("msExchHomeServerName").Cast(Of Object).FirstOrDefault()), "")
        ' The server name is the text after the last "=", so ".../cn=Servers/cn=EX01" gives
        ' "EX01"; a DN with no "=", including the "" default, is used whole.
        Dim mbx As New Mailbox(serverDN, CStr(r.Properties("legacyExchangeDN").Cast(Of Object).FirstOrDefault())) With {.MailboxServerName = serverDN.Substring(serverDN.LastIndexOf("=") + 1)}
        Log("Folder delegates of " & name)
        Try
            Dim dm As DelegateMigration = Nothing
            ' Only the first mailbox on a server creates and logs on a session; the handlers are
            ' attached before Logon so that its events reach the log.
            If Not sessions.TryGetValue(serverDN, dm) Then
                dm = New DelegateMigration(serverDN, New List(Of String))
                sessions(serverDN) = dm
                AddHandler dm.StatusEvent, Sub(t, msg, data, ByRef cancel) Log(msg)
                AddHandler dm.OperationException, Sub(res, ByRef cancel) Log(res.ResultMessage & If(res.OperationException Is Nothing, "", " " & res.OperationException.Message))
                dm.Logon(New DelegateMigration.MapiLogonInfo(serverDN & "/cn=Microsoft System Attendant", mbx.MailboxServerName, serverDN), creds)
            End If
            ' Rows already in the shared table belong to earlier mailboxes on the server; with 3
            ' rows before and 5 after, Skip(3) copies only the last two under this name.
            Dim seen As Integer = dm.AmbiguousDelegates.Rows.Count
            dm.ResolveDelegates(mbx, root)
            For Each row As DataRow In dm.AmbiguousDelegates.Rows.Cast(Of DataRow).Skip(seen)
                ' The first four columns are passed as windowsDN, legacy DN, searched value and
                ' rights.
                AddAmbiguous(name, CStr(row(0)), CStr(row(1)), CStr(row(2)), CStr(row(3)))
            Next
            For Each x500 In dm.UnresolvableDelegates
                AddUnresolvable(name, x500)
            Next
        Catch ex As Exception
            ' A failing mailbox is logged, and ResolvePackage moves on to the next.
            Log(name & ": " & ex.Message)
        End Try
    End Sub

    ' The engine leaves each send-on-behalf delegate as "SOBD:<legacyExchangeDN>" in otherMailbox; a single match becomes a publicDelegates link.
    Private Sub ResolveSendOnBehalf(mbx As DirectoryEntry, name As String, root As DirectoryEntry)
        Log("Send-on-behalf delegates of " & name)
        ' ToList takes a snapshot, because a match removes its entry from otherMailbox, which must
        ' not change while it is being enumerated.
        For Each sob In mbx.Properties("otherMailbox").Cast(Of Object).Select(Function(v) CStr(v)).Where(Function(v) v.StartsWith("SOBD:", StringComparison.OrdinalIgnoreCase)).ToList()
            ' Drops the 5-character "SOBD:" prefix and a trailing "migrated" or "$migrated",
            ' ignoring case: "SOBD:/o=Org/cn=Recipients/cn=u1$migrated" gives
            ' "/o=Org/cn=Recipients/cn=u1".
            Dim x500 As String = Regex.Replace(sob.Substring(5), "\$?migrated$", "", RegexOptions.IgnoreCase)
            ' Escapes LDAP filter specials as a backslash plus two hex digits: "*" becomes \2a,
            ' "(" becomes \28, ")" becomes \29 and "\" becomes \5c.
            Dim esc As String = Regex.Replace(x500, "[*()\\]", Function(m) "\" & AscW(m.Value).ToString("x2"))
            ' A delegate matches on its current legacyExchangeDN or on an X500 proxy address that
            ' holds it.
            Using ds As New DirectorySearcher(root, "(|(legacyExchangeDN=" & esc & ")(proxyAddresses=X500:" & esc & "))", {"distinguishedName", "legacyExchangeDN"}, SearchScope.Subtree)
                Dim res = ds.FindAll()
                ' Exactly one match links the delegate and drops the SOBD entry, and both changes
                ' are written in one CommitChanges.
                If res.Count = 1 Then
                    mbx.Properties("publicDelegates").Add(CStr(res(0).Properties("distinguishedName")(0)))
                    mbx.Properties("otherMailbox").Remove(sob)
                    mbx.CommitChanges()
                    Log("Send-on-behalf delegate " & x500 & " resolved to " & CStr(res(0).Properties("distinguishedName")(0)))
                ElseIf res.Count = 0 Then
                    AddUnresolvable(name, x500)
                Else
                    ' Several matches add one row per candidate, with its ADsPath in the windowsdn
                    ' column and "SendOnBehalf" as rights; the SOBD entry stays.
                    For Each m As SearchResult In res
                        AddAmbiguous(name, m.Path, CStr(m.Properties("legacyExchangeDN").Cast(Of Object).FirstOrDefault()), x500, "SendOnBehalf")
                    Next
                End If
            End Using
        Next
    End Sub
End Class
