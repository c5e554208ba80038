' MapiConnectionTests: the Review page's connection tests: a MAPI logon to every Exchange server the batch's mailboxes live on (source) or go to (target),
' and a mailbox open in every database they use. A target database whose mailboxes are not created yet passes when its server accepts the logon.
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Mapi.NET

Friend Module MapiConnectionTests
    Private Const Office365Host As String = "outlook.office365.com"

    Friend Sub Run(pack As MigrationPackage, source As Boolean, addServer As Action(Of String, String, String, Boolean, String), addDb As Action(Of String, String, String, Boolean, String))
        Dim env = If(source, pack.SourceEnvironment, pack.TargetEnvironment)
        Dim cloud = If(source, pack.IsOffice365BasedSource, pack.IsOffice365BasedTarget)
        Dim cred As New Net.NetworkCredential(If(cloud, If(source, pack.SourceOffice365Info, pack.TargetOffice365Info).Office365UserName, env.MapiAccount), If(cloud, If(source, pack.SourceOffice365Info, pack.TargetOffice365Info).Office365Password, env.MapiPassword))
        ' One entry per mailbox: server, server DN, database (CN=<name> from the DN where only the DN is set, as a TAB import sets it), mailbox (legacyExchangeDN, or UPN in Office 365;
        ' an Office 365 target is tested through the service mailbox the engine logs on with, as its users get their mailboxes only when the console licenses them), RPC over HTTP in use.
        Dim boxes = pack.MigrationSelections.Select(Function(s) If(source,
            New With {.Server = If(cloud, Office365Host, s.SourceRecipient.SourceServerName), .ServerDN = CStr(If(s.SourceRecipient.AdditionalProperties.ContainsKey("SourceSysMbxDN"), s.SourceRecipient.AdditionalProperties("SourceSysMbxDN"), "")).Replace("/cn=Microsoft System Attendant", ""),
                      .Db = If(s.SourceRecipient.SourceMailStore <> "", s.SourceRecipient.SourceMailStore, s.SourceRecipient.SourceMailStoreDN.Split(","c)(0)), .Mailbox = If(cloud, s.SourceRecipient.UPN, s.SourceRecipient.LegacyExchangeDN), .Roh = s.SourceRecipient.ROHSettings <> ""},
            New With {.Server = If(cloud, Office365Host, s.TargetRecipient.TargetServerName), .ServerDN = s.TargetRecipient.TargetExchangeServerDN,
                      .Db = s.TargetRecipient.TargetMailStore, .Mailbox = If(cloud, pack.TargetOffice365Info.JumpMailbox.JumpMailbox.UserPrincipalName, s.TargetRecipient.TargetLegacyExchangeDN), .Roh = s.TargetRecipient.ROHSettings <> ""})).
            Where(Function(b) Not String.IsNullOrEmpty(b.Server)).ToList
        Dim sessions As New Dictionary(Of String, Session)(StringComparer.OrdinalIgnoreCase)
        Try
            For Each server In boxes.GroupBy(Function(b) b.Server, StringComparer.OrdinalIgnoreCase)
                Dim kind = If(cloud, "Office 365", If(server.Any(Function(b) b.Roh), "RPC/HTTP", "MAPI"))
                Try
                    Dim known = server.FirstOrDefault(Function(b) Not String.IsNullOrEmpty(b.Mailbox))
                    Dim profile = Profiles.Profiles.GetOrCreateProfile("Connection test: " & server.Key)
                    profile.AddExchangeMailbox(server.Key, server.First.ServerDN, If(known IsNot Nothing, known.Mailbox, server.First.ServerDN & "/cn=Microsoft System Attendant"), Nothing)
                    Dim session = profile.CreateSession()
                    session.LogonCredentials = cred
                    If session.Logon(Flags.MapiLogonFlags.NoMail Or Flags.MapiLogonFlags.NewSession Or Flags.MapiLogonFlags.DoNotShowDialog).Success Then
                        sessions(server.Key) = session
                        addServer(kind, server.Key, "", True, "")
                    Else
                        addServer(kind, server.Key, "", False, "MAPI logon failed" & session.GETLASTERROR)
                    End If
                Catch ex As Exception
                    addServer(kind, server.Key, "", False, ex.Message)
                End Try
            Next
            For Each db In boxes.Where(Function(b) Not String.IsNullOrEmpty(b.Db)).GroupBy(Function(b) b.Db, StringComparer.OrdinalIgnoreCase)
                Dim session As Session = Nothing
                If Not sessions.TryGetValue(db.First.Server, session) Then
                    addDb("", db.Key, "", False, "The server " & db.First.Server & " of this database could not be reached.")
                    Continue For
                End If
                Try
                    Dim mailbox = db.FirstOrDefault(Function(b) Not String.IsNullOrEmpty(b.Mailbox))
                    If mailbox IsNot Nothing Then
                        Using store = If(cloud, session.OpenExchangeMailbox(mailbox.Mailbox, Office365Host, cred, 0, 0, Nothing, True), session.OpenExchangeMailbox(mailbox.Mailbox, db.First.Server, 0, 0, True))
                        End Using
                    End If
                    addDb("", db.Key, "", True, "")
                Catch ex As MapiException When Not source AndAlso ex.HResult = Enums.Mapi_Error.MAPI_E_NOT_FOUND
                    addDb("", db.Key, "", True, "")
                Catch ex As Exception
                    addDb("", db.Key, "", False, ex.Message)
                End Try
            Next
        Finally
            For Each s In sessions.Values
                s.Dispose()
            Next
        End Try
    End Sub
End Module
