// Stand-in for the Exchange and Exchange Online cmdlets: each reads or writes the stand-in directories (slapd) through System.DirectoryServices.
using System.Collections;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Linq;
using System.Management.Automation.Runspaces;
using System.Security.AccessControl;
using System.Security.Principal;

namespace System.Management.Automation
{
    internal sealed partial class Exchange
    {
        internal static readonly string CloudServer = Environment.GetEnvironmentVariable("ELLERIX_TENANT_IP") ?? "127.0.0.4";
        private static readonly string Port = Environment.GetEnvironmentVariable("ELLERIX_LDAP_PORT");
        internal static readonly Dictionary<string, Func<Invocation, object>> Cmdlets = new Dictionary<string, Func<Invocation, object>>(StringComparer.OrdinalIgnoreCase)
        {
            ["Get-Mailbox"] = i => Org(i).GetRecipients(i, "(homeMDB=*)", "Mailbox"),
            ["Get-MailUser"] = i => Org(i).GetRecipients(i, "(&(targetAddress=*)(!(homeMDB=*)))", "MailUser"),
            ["Enable-Mailbox"] = i => Org(i).EnableMailbox(i),
            ["Disable-Mailbox"] = i => Org(i).Disable(i, "homeMDB", "mailbox user"),
            ["Disable-MailUser"] = i => Org(i).Disable(i, "targetAddress", "mail user"),
            ["Remove-MailUser"] = i => { var e = Org(i).Entry(Dn(Org(i).Recipient(i, "(targetAddress=*)", "mail user").Path)); e.Parent.Children.Remove(e); return null; },
            ["Set-Mailbox"] = i => Org(i).SetRecipient(i, "(homeMDB=*)", "mailbox"),
            ["Set-MailUser"] = i => Org(i).SetRecipient(i, "(targetAddress=*)", "mail user"),
            ["New-MailUser"] = i => Org(i).NewMailUser(i),
            ["Add-MailboxPermission"] = i => Org(i).AddMailboxPermission(i),
            ["Set-MailboxRegionalConfiguration"] = i => { var r = Org(i).Recipient(i, "(homeMDB=*)", "mailbox"); if (i.Has("Language")) Org(i).Write(Dn(r.Path), ("msExchUserCulture", i.Str("Language"))); return null; },
            ["Get-MailboxDatabase"] = i => Org(i).Config("(objectClass=msExchPrivateMDB)", i.Str("Identity", 0)).Select(Org(i).Database).ToList(),
            ["Get-ExchangeServer"] = i => Org(i).Config("(objectClass=msExchExchangeServer)", i.Str("Identity", 0)).Select(Org(i).ServerObject).ToList(),
            ["Get-GlobalAddressList"] = i => Org(i).Config("(objectClass=addressBookContainer)", i.Str("Identity", 0)).Where(r => r.Path.IndexOf(",CN=All Global Address Lists,", StringComparison.OrdinalIgnoreCase) >= 0).Select(e => Typed(Org(i).Obj(e, "Name", "cn"), "GlobalAddressList")).ToList(),
            ["Update-GlobalAddressList"] = i => Org(i).UpdateGal(i),
            ["Set-AdServerSettings"] = i => { Org(i).ViewEntireForest = i.Switch("ViewEntireForest"); return null; },
            ["Get-OrganizationConfig"] = i => Org(i).Config("(objectClass=msExchOrganizationContainer)", null).Select(e => Typed(Org(i).Obj(e, "Name", "cn"), "OrganizationConfig")).ToList(),
            ["Get-Recipient"] = i => Org(i).GetRecipients(i, "(|(objectClass=user)(objectClass=group))(mailNickname=*)", "Recipient"),
            ["Get-DistributionGroup"] = i => Org(i).GetRecipients(i, Groups, "DistributionGroup"),
            ["New-DistributionGroup"] = i => Org(i).NewGroup(i),
            ["Set-DistributionGroup"] = i => Org(i).SetRecipient(i, Groups, "distribution group"),
            ["Add-DistributionGroupMember"] = i => Org(i).GroupMembers(i, true),
            ["Update-DistributionGroupMember"] = i => Org(i).GroupMembers(i, false),
            ["Add-RecipientPermission"] = i => Org(i).AddSendAs(i),
            ["Set-CASMailbox"] = i => Org(i).SetCas(i),
            ["Set-MailboxAutoReplyConfiguration"] = i => Org(i).SetAutoReply(i),
        };

        internal static readonly Dictionary<string, Func<Invocation, object>> Connectors = new Dictionary<string, Func<Invocation, object>>(StringComparer.OrdinalIgnoreCase)
        {
            ["Connect-ExchangeOnline"] = i => { i.Ip.Rs.Exchange = Connect(CloudServer, Cred(i, i.Str("UserPrincipalName"))); i.Ip.Rs.ExchangeCommands = Commands.Names(i.Get("CommandName")); return null; },
            ["Disconnect-ExchangeOnline"] = i => { i.Ip.Rs.Exchange = null; return null; },
            ["Connect-MgGraph"] = i => { Graph = Connect(CloudServer, Cred(i, null)); return null; },
            ["Disconnect-MgGraph"] = i => { Graph = null; return null; },
        };

        internal readonly string Server; internal bool ViewEntireForest;
        private readonly string _user, _password;
        internal readonly string DomainNC, ConfigNC;

        private Exchange(string server, string user, string password)
        {
            Server = server; _user = user; _password = password;
            var root = Entry("RootDSE");
            DomainNC = (string)root.Properties["defaultNamingContext"].Value;
            ConfigNC = (string)root.Properties["configurationNamingContext"].Value;
        }

        internal static Exchange Connect(string server, PSCredential credential)
        {
            if (credential == null) throw new RuntimeException("A credential is required to connect to " + server + ".");
            var nc = credential.GetNetworkCredential();
            Exchange org;
            try
            {
                var anon = new Exchange(server, null, null);
                var sr = nc.UserName.Contains('=') ? null : anon.Search(anon.DomainNC, $"(&(objectClass=user)(|(sAMAccountName={Esc(nc.UserName)})(userPrincipalName={Esc(nc.UserName)})))", SearchScope.Subtree).FirstOrDefault();
                org = new Exchange(server, sr == null ? nc.UserName : Dn(sr.Path), nc.Password);
                org.Entry(org.DomainNC).RefreshCache();
            }
            catch (Exception) { throw new RuntimeException("Access is denied. The user name or password is incorrect.", "AccessDenied", ErrorCategory.AuthenticationError, credential.UserName); }
            return org;
        }

        private static PSCredential Cred(Invocation i, string user)
        {
            if (i.Get("Credential") is PSCredential c) return c;
            return i.Ip.Rs.Host?.UI.PromptForCredential("Sign in", "Enter the credentials for " + user, user, CloudServer);
        }

        private static Exchange Org(Invocation i) => i.Ip.Rs.Exchange;

        internal DirectoryEntry Entry(string dn) => new DirectoryEntry($"LDAP://{Server}{(Port == null || Server.Contains(':') ? "" : ":" + Port)}{(dn == null ? "" : "/" + dn)}", _user, _password, AuthenticationTypes.None);

        internal static string Dn(string path) => path.Substring(path.IndexOf('/', 7) + 1);

        internal static string Esc(string v) => v.Replace("\\", "\\5c").Replace("*", "\\2a").Replace("(", "\\28").Replace(")", "\\29").Replace("\0", "\\00");

        private dynamic Ldap()
        {
            var asm = Reflection.Assembly.Load("Novell.Directory.Ldap, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756");
            dynamic c = Activator.CreateInstance(asm.GetType("Novell.Directory.Ldap.LdapConnection"));
            var hp = (Port == null || Server.Contains(':') ? Server : Server + ":" + Port).Split(':');
            c.Connect(hp[0], hp.Length > 1 ? int.Parse(hp[1]) : 389);
            if (_user != null) c.Bind(_user, _password);
            return c;
        }

        // Novell's Disconnect sends the unbind and then aborts its reader thread, which may have stopped and cleared itself in between (the server closes
        // the socket on the unbind): Connection.shutdown then throws a NullReferenceException though the work is done and the socket closed.
        private static void Disconnect(dynamic c) { try { c.Disconnect(); } catch (NullReferenceException) { } }

        private static byte[] Unsigned(sbyte[] v) { var b = new byte[v.Length]; Buffer.BlockCopy(v, 0, b, 0, v.Length); return b; }

        internal Dictionary<string, byte[]> Binary(string dn, params string[] attrs)
        {
            var c = Ldap();
            try
            {
                var e = c.Read(dn, attrs);
                var result = new Dictionary<string, byte[]>(StringComparer.OrdinalIgnoreCase);
                foreach (var a in attrs) { var v = e.getAttribute(a); result[a] = v == null ? null : Unsigned((sbyte[])v.ByteValue); }
                return result;
            }
            finally { Disconnect(c); }
        }

        internal void Write(string dn, params (string attr, object value)[] changes)
        {
            var c = Ldap();
            try
            {
                var asm = ((object)c).GetType().Assembly;
                var modType = asm.GetType("Novell.Directory.Ldap.LdapModification");
                var mods = Array.CreateInstance(modType, changes.Length);
                for (int k = 0; k < changes.Length; k++)
                    mods.SetValue(Activator.CreateInstance(modType, changes[k].value == null ? 1 : 2, Attr(asm, changes[k].attr, changes[k].value)), k);
                c.Modify(dn, (dynamic)mods);
            }
            finally { Disconnect(c); }
        }

        private static object Attr(Reflection.Assembly asm, string name, object v)
        {
            dynamic a = Activator.CreateInstance(asm.GetType("Novell.Directory.Ldap.LdapAttribute"), name);
            foreach (var item in v == null ? new object[0] : v is byte[] || v is string ? new[] { v } : Commands.Many(v))
                if (item is byte[] b) { var sb = new sbyte[b.Length]; Buffer.BlockCopy(b, 0, sb, 0, b.Length); a.addValue(sb); }
                else a.addValue(Interpreter.Text(item));
            return a;
        }

        internal IEnumerable<SearchResult> Search(string root, string filter, SearchScope scope)
        {
            using (var s = new DirectorySearcher(Entry(root), filter) { SearchScope = scope })
                foreach (SearchResult r in s.FindAll()) yield return r;
        }

        internal static object Val(SearchResult r, string attr) => r.Properties.Contains(attr) && r.Properties[attr].Count > 0 ? r.Properties[attr][0] : null;
        internal static string Str(SearchResult r, string attr) => Val(r, attr) is byte[] b ? Text.Encoding.UTF8.GetString(b) : Val(r, attr)?.ToString();
        private Guid? GuidOf(SearchResult r, string attr) => Binary(Dn(r.Path), attr)[attr] is byte[] b && b.Length == 16 ? new Guid(b) : (Guid?)null;
        private static string Cn(string dn) => dn == null ? null : dn.Substring(3, (dn + ",").IndexOf(',') - 3);

        private PSObject Obj(SearchResult r, params string[] map)
        {
            var o = new PSObject().Note("Identity", Cn(Dn(r.Path))).Note("DistinguishedName", Dn(r.Path)).Note("Guid", GuidOf(r, "objectGUID") ?? Guid.Empty);
            for (int k = 0; k < map.Length; k += 2) o.Note(map[k], Str(r, map[k + 1]));
            return o;
        }

        private static PSObject Typed(PSObject o, string type) { o.TypeNames.Insert(0, "Deserialized.Microsoft.Exchange.Data.Directory.Management." + type); return o; }

        private IEnumerable<SearchResult> Config(string filter, string identity)
        {
            var all = Search(ConfigNC, filter, SearchScope.Subtree);
            return identity == null ? all : all.Where(r => identity.Equals(Cn(Dn(r.Path)), StringComparison.OrdinalIgnoreCase) || identity.Equals(Dn(r.Path), StringComparison.OrdinalIgnoreCase) || ("cn=" + identity).Equals(Dn(r.Path), StringComparison.OrdinalIgnoreCase));
        }

        private PSObject Database(SearchResult r) => Typed(Obj(r, "Name", "cn", "EdbFilePath", "msExchEDBFile", "LogFolderPath", "msExchESEParamLogFilePath", "ExchangeLegacyDN", "legacyExchangeDN")
            .Note("Server", Cn(Str(r, "msExchOwningServer"))).Note("Recovery", false).Note("Mounted", true).Note("IsValid", true), "MailboxDatabase");

        private PSObject ServerObject(SearchResult r)
        {
            int.TryParse(Str(r, "msExchCurrentServerRoles"), out var roles);
            var version = Str(r, "serialNumber") ?? "";
            var ip = r.Properties.Contains("networkAddress") ? r.Properties["networkAddress"].Cast<object>().Select(a => a.ToString()).FirstOrDefault(a => a.StartsWith("ncacn_ip_tcp:"))?.Substring(13) : null;
            var fqdn = Str(r, "dNSHostName") ?? ip ?? Cn(Dn(r.Path));
            return Typed(Obj(r, "Name", "cn", "ExchangeLegacyDN", "legacyExchangeDN", "AdminDisplayVersion", "serialNumber")
                .Note("Fqdn", fqdn).Note("IsMailboxServer", (roles & 2) != 0).Note("IsClientAccessServer", (roles & 4) != 0).Note("IsUnifiedMessagingServer", (roles & 16) != 0)
                .Note("IsHubTransportServer", (roles & 32) != 0).Note("IsE14OrLater", !System.Text.RegularExpressions.Regex.IsMatch(version, @"Version [1-8]\.")).Note("IsValid", true)
                .Note("Domain", fqdn.Contains('.') ? fqdn.Substring(fqdn.IndexOf('.') + 1) : "").Note("Site", Cn(Str(r, "msExchServerSite"))).Note("Edition", "Standard"), "ExchangeServer");
        }

        private static readonly string[] Map = new[] {
            "Name", "cn", "DisplayName", "displayName", "Alias", "mailNickname", "SamAccountName", "sAMAccountName", "UserPrincipalName", "userPrincipalName",
            "LegacyExchangeDN", "legacyExchangeDN", "WindowsEmailAddress", "mail", "ExternalEmailAddress", "targetAddress", "FirstName", "givenName", "LastName", "sn" }
            .Concat(Enumerable.Range(1, 15).SelectMany(n => new[] { "CustomAttribute" + n, "extensionAttribute" + n })).ToArray();

        private PSObject RecipientObject(SearchResult r, string type)
        {
            var o = Typed(Obj(r, Map), type);
            var proxies = r.Properties.Contains("proxyAddresses") ? r.Properties["proxyAddresses"].Cast<object>().Select(p => p.ToString()).ToArray() : new string[0];
            var primary = proxies.FirstOrDefault(p => p.StartsWith("SMTP:", StringComparison.Ordinal))?.Substring(5) ?? Str(r, "mail");
            int.TryParse(Str(r, "msExchRecipientTypeDetails"), out var details);
            var mailbox = Val(r, "homeMDB") != null;
            var server = Str(r, "msExchHomeServerName");
            o.Note("Identity", Dn(r.Path)).Note("Id", Cn(Dn(r.Path))).Note("EmailAddresses", proxies).Note("PrimarySmtpAddress", primary)
             .Note("Database", Cn(Str(r, "homeMDB"))).Note("ServerLegacyDN", server).Note("ServerName", server?.Split('=').Last().ToLowerInvariant()).Note("IsMailboxEnabled", mailbox).Note("ExchangeGuid", GuidOf(r, "msExchMailboxGuid") ?? Guid.Empty)
             .Note("HiddenFromAddressListsEnabled", string.Equals(Str(r, "msExchHideFromAddressLists"), "TRUE", StringComparison.OrdinalIgnoreCase))
             .Note("RecipientType", mailbox ? "UserMailbox" : Val(r, "targetAddress") != null ? "MailUser" : "User")
             .Note("RecipientTypeDetails", details == 4 ? "SharedMailbox" : details == 16 ? "RoomMailbox" : details == 32 ? "EquipmentMailbox" : details == 2 ? "LinkedMailbox" : mailbox ? "UserMailbox" : Val(r, "targetAddress") != null ? "MailUser" : "User")
             .Note("ExternalDirectoryObjectId", Server == CloudServer ? (GuidOf(r, "objectGUID") ?? Guid.Empty).ToString() : "");
            return o;
        }

        private string IdentityFilter(object identity)
        {
            if (identity is PSObject p) identity = Interpreter.GetMember(p, "DistinguishedName") ?? Interpreter.GetMember(p, "Identity");
            var id = Interpreter.Text(identity);
            if (Guid.TryParse(id, out var g))
            {
                var hex = string.Concat(g.ToByteArray().Select(b => "\\" + b.ToString("x2")));
                return $"(|(objectGUID={hex})(msExchMailboxGuid={hex}))";
            }
            var e = Esc(id.Contains('\\') && !id.Contains('=') ? id.Substring(id.IndexOf('\\') + 1) : id);
            return $"(|(cn={e})(sAMAccountName={e})(userPrincipalName={e})(mailNickname={e})(mail={e})(proxyAddresses=smtp:{e})(legacyExchangeDN={e})(displayName={e}))";
        }

        private IEnumerable<SearchResult> Find(string kind, object identity)
        {
            var id = identity is PSObject ? Interpreter.Text(Interpreter.GetMember(identity, "DistinguishedName")) : Interpreter.Text(identity);
            var cls = kind.Contains("(objectClass=") ? "" : "(objectClass=user)";
            if (identity != null && id.Contains('=') && id.Contains(','))
            {
                try { return Search(id, $"(&{cls}{kind})", SearchScope.Base).ToList(); }
                catch (Exception) { return new SearchResult[0]; }
            }
            return Search(DomainNC, $"(&{cls}{kind}{(identity == null ? "" : IdentityFilter(identity))})", SearchScope.Subtree);
        }

        private object GetRecipients(Invocation i, string kind, string type)
        {
            var identity = i.Get("Identity", 0);
            var anr = i.Str("Anr");
            if (anr != null) kind += $"(|(displayName={Esc(anr)}*)(cn={Esc(anr)}*)(mail={Esc(anr)}*)(sAMAccountName={Esc(anr)}*)(mailNickname={Esc(anr)}*)(givenName={Esc(anr)}*)(sn={Esc(anr)}*))";
            var list = Find(kind, identity).Where(r => Dn(r.Path).IndexOf(",CN=Deleted Objects,", StringComparison.OrdinalIgnoreCase) >= 0 == i.Switch("SoftDeletedMailbox"))
                .Select(r => IsGroup(r) ? GroupObject(r) : RecipientObject(r, type));
            var filter = i.Str("Filter");
            if (filter != null)
            {
                var f = Interpreter.ParseFilter(filter);
                list = list.Where(o => { i.Ip.FilterObject = o; try { return Interpreter.IsTrue(f.Eval(i.Ip)); } finally { i.Ip.FilterObject = null; } });
            }
            var size = i.Str("ResultSize");
            if (size != null && int.TryParse(size, out var n)) list = list.Take(n);
            var result = list.ToList();
            if (identity != null && result.Count == 0)
                throw new RuntimeException($"The operation couldn't be performed because object '{Interpreter.Text(identity)}' couldn't be found on '{Server}'.", "ManagementObjectNotFoundException", ErrorCategory.ObjectNotFound, identity);
            return result;
        }

        private SearchResult Recipient(Invocation i, string kind, string what)
        {
            var identity = i.Get("Identity", 0);
            var r = Find(kind, identity).FirstOrDefault();
            if (r != null) return r;
            if (Find("", identity).Any()) throw new RuntimeException($"'{Interpreter.Text(identity)}' isn't a {what}.", "RecipientTaskException", ErrorCategory.InvalidArgument, identity);
            throw new RuntimeException($"The operation couldn't be performed because object '{Interpreter.Text(identity)}' couldn't be found on '{Server}'.", "ManagementObjectNotFoundException", ErrorCategory.ObjectNotFound, identity);
        }

        private SearchResult One(string filter, string what, object identity) =>
            Search(ConfigNC, filter, SearchScope.Subtree).FirstOrDefault() ?? throw new RuntimeException($"The {what} '{identity}' couldn't be found.", "ManagementObjectNotFoundException", ErrorCategory.ObjectNotFound, identity);

        private string AcceptedDomain()
        {
            var d = Search(ConfigNC, "(objectClass=msExchAcceptedDomain)", SearchScope.Subtree).Select(r => Str(r, "msExchAcceptedDomainName")).FirstOrDefault(n => n != null);
            return d ?? string.Join(".", DomainNC.Split(',').Select(p => p.Substring(3)));
        }

        private object EnableMailbox(Invocation i)
        {
            var identity = i.Get("Identity", 0);
            var user = Find("", identity).FirstOrDefault()
                ?? throw new RuntimeException($"The operation couldn't be performed because object '{Interpreter.Text(identity)}' couldn't be found on '{Server}'.", "ManagementObjectNotFoundException", ErrorCategory.ObjectNotFound, identity);
            if (Val(user, "homeMDB") != null)
                throw new RuntimeException($"User \"{Interpreter.Text(identity)}\" is of type UserMailbox. Please make sure that this recipient matches the required recipient type for this task.", "RecipientTaskException", ErrorCategory.InvalidArgument, identity);
            var dbName = i.Str("Database");
            var dbs = Config("(objectClass=msExchPrivateMDB)", null).ToList();
            var db = dbName == null ? dbs.FirstOrDefault()
                : dbs.FirstOrDefault(r => dbName.Equals(Cn(Dn(r.Path)), StringComparison.OrdinalIgnoreCase) || dbName.Equals(Dn(r.Path), StringComparison.OrdinalIgnoreCase) || ("CN=" + dbName).Equals(Dn(r.Path), StringComparison.OrdinalIgnoreCase));
            if (db == null) throw new RuntimeException($"The specified mailbox database \"{dbName}\" doesn't exist.", "ManagementObjectNotFoundException", ErrorCategory.ObjectNotFound, dbName);
            var org = One("(objectClass=msExchOrganizationContainer)", "organization", "");
            var alias = i.Str("Alias") ?? Str(user, "mailNickname") ?? Str(user, "sAMAccountName") ?? Cn(Dn(user.Path));
            var smtp = alias + "@" + AcceptedDomain();
            var server = Str(db, "msExchOwningServer");
            var details = i.Switch("Shared") ? 4 : i.Switch("Room") ? 16 : i.Switch("Equipment") ? 32 : i.Has("LinkedMasterAccount") ? 2 : 1;
            var guid = Guid.NewGuid();
            var legacyDN = (Str(org, "legacyExchangeDN") ?? "/o=" + Cn(Dn(org.Path))) + "/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=" + alias;
            var changes = new List<(string, object)> {
                ("homeMDB", Dn(db.Path)), ("mailNickname", alias), ("msExchMailboxGuid", guid.ToByteArray()),
                ("legacyExchangeDN", legacyDN),
                ("msExchRecipientTypeDetails", details), ("msExchUserAccountControl", details == 1 ? 0 : 2),
                ("msExchRecipientDisplayType", details == 1 ? 1073741824 : details == 16 ? 7 : details == 32 ? 8 : 0) };
            if (server != null) { changes.Add(("msExchHomeServerName", Str(Search(server, "(objectClass=*)", SearchScope.Base).First(), "legacyExchangeDN") ?? server)); changes.Add(("homeMTA", "CN=Microsoft MTA," + server)); }
            if (Val(user, "mail") == null) changes.Add(("mail", smtp));
            if (!user.Properties.Contains("proxyAddresses")) changes.Add(("proxyAddresses", "SMTP:" + (Str(user, "mail") ?? smtp)));
            if (details == 2) changes.Add(("msExchMasterAccountSid", LinkedSid(i)));
            Write(Dn(user.Path), changes.ToArray());
            Mapi.NET.Store.CreateMailboxStore(legacyDN, guid, server == null ? "" : Cn(server), Str(user, "mail") ?? smtp, Str(user, "displayName") ?? alias);
            return RecipientObject(Search(Dn(user.Path), "(objectClass=*)", SearchScope.Base).First(), "Mailbox");
        }

        private static byte[] LinkedSid(Invocation i)
        {
            var dc = i.Str("LinkedDomainController");
            var linked = Connect(dc, (PSCredential)i.Get("LinkedCredential"));
            var r = linked.Find("", i.Get("LinkedMasterAccount")).FirstOrDefault()
                ?? throw new RuntimeException($"The linked master account '{i.Str("LinkedMasterAccount")}' couldn't be found on '{dc}'.", "ManagementObjectNotFoundException", ErrorCategory.ObjectNotFound, i.Get("LinkedMasterAccount"));
            return linked.Binary(Dn(r.Path), "objectSid")["objectSid"];
        }

        private static readonly string[] ExchangeAttributes = { "homeMDB", "homeMTA", "msExchHomeServerName", "msExchMailboxGuid", "msExchRecipientTypeDetails", "msExchRecipientDisplayType",
            "msExchUserAccountControl", "msExchMasterAccountSid", "msExchMailboxSecurityDescriptor", "legacyExchangeDN", "proxyAddresses", "mail", "mailNickname", "targetAddress", "showInAddressBook", "msExchUserCulture" };

        private object Disable(Invocation i, string attribute, string what)
        {
            var r = Recipient(i, $"({attribute}=*)", what);
            var dn = Dn(r.Path);
            Write(dn, ExchangeAttributes.Where(a => r.Properties.Contains(a)).Select(a => (a, (object)null)).ToArray());
            return null;
        }

        private object SetRecipient(Invocation i, string kind, string what)
        {
            var r = Recipient(i, kind, what);
            var changes = new List<(string, object)>();
            foreach (var kv in i.Named)
            {
                var v = Interpreter.Base(kv.Value);
                var k = Array.FindIndex(Map, m => m.Equals(kv.Key, StringComparison.OrdinalIgnoreCase));
                string attr = k >= 0 && k % 2 == 0 ? Map[k + 1] : null;
                switch (kv.Key.ToLowerInvariant())
                {
                    case "identity": case "confirm": case "domaincontroller": case "erroraction": continue;
                    case "applymandatoryproperties": if (Val(r, "msExchRecipientTypeDetails") == null) changes.Add(("msExchRecipientTypeDetails", 1)); continue;
                    case "emailaddresses": attr = "proxyAddresses"; v = Commands.Many(v).Select(Interpreter.Text).ToArray(); break;
                    case "hiddenfromaddresslistsenabled": attr = "msExchHideFromAddressLists"; v = Interpreter.IsTrue(v) ? "TRUE" : "FALSE"; break;
                    case "exchangeguid": attr = "msExchMailboxGuid"; v = Guid.Parse(Interpreter.Text(v)).ToByteArray(); break;
                    case "primarysmtpaddress": attr = "mail"; break;
                }
                if (attr == null) throw new RuntimeException($"A parameter cannot be found that matches parameter name '{kv.Key}'.", "NamedParameterNotFound", ErrorCategory.InvalidArgument, kv.Key);
                var empty = v == null || (v is string s && s.Length == 0);
                if (empty ? r.Properties.Contains(attr) : v is byte[] || Interpreter.Text(v) != string.Join(" ", r.Properties.Contains(attr) ? r.Properties[attr].Cast<object>().Select(Interpreter.Text) : new string[0]))
                    changes.Add((attr, empty ? null : v));
            }
            if (changes.Count > 0) Write(Dn(r.Path), changes.ToArray());
            else i.Ip.Streams.Warning.Add(new WarningRecord($"The command completed successfully but no settings of '{Dn(r.Path)}' have been modified."));
            return null;
        }

        private object NewMailUser(Invocation i)
        {
            var name = i.Str("Name", 0);
            var ou = i.Str("OrganizationalUnit") ?? "CN=Users," + DomainNC;
            var parent = Entry(ou);
            var e = parent.Children.Add("CN=" + name.Replace(",", "\\,"), "user");
            e.Properties["sAMAccountName"].Value = i.Str("Alias") ?? name;
            e.Properties["sn"].Value = i.Str("LastName") ?? name;
            e.Properties["targetAddress"].Value = "SMTP:" + i.Str("ExternalEmailAddress");
            foreach (var (p, a) in new[] { ("DisplayName", "displayName"), ("Alias", "mailNickname"), ("MicrosoftOnlineServicesID", "userPrincipalName"), ("PrimarySmtpAddress", "mail"), ("FirstName", "givenName") })
                if (i.Str(p) != null) e.Properties[a].Value = i.Str(p);
            e.CommitChanges();
            var g = Guid.NewGuid();
            Write(Dn(e.Path), new[] { ("objectGUID", (object)g.ToByteArray()), ("objectSid", CloudSid(g)) }.Take(Server == CloudServer ? 2 : 1).ToArray());
            if (i.Get("Password") is Security.SecureString pw) e.Invoke("SetPassword", new Net.NetworkCredential("", pw).Password);
            return RecipientObject(Search(Dn(e.Path), "(objectClass=*)", SearchScope.Base).First(), "MailUser");
        }

        private object AddMailboxPermission(Invocation i)
        {
            var e = Recipient(i, "(homeMDB=*)", "mailbox");
            var who = i.Get("User") ?? i.Get("Owner");
            var sid = TrusteeSid(who);
            var sdBytes = Binary(Dn(e.Path), "msExchMailboxSecurityDescriptor")["msExchMailboxSecurityDescriptor"];
            var system = new SecurityIdentifier(WellKnownSidType.LocalSystemSid, null);
            var sd = sdBytes != null ? new RawSecurityDescriptor(sdBytes, 0) : new RawSecurityDescriptor(ControlFlags.DiscretionaryAclPresent | ControlFlags.SelfRelative, system, system, null, new RawAcl(2, 0));
            if (i.Has("Owner")) sd.Owner = sid;
            else
            {
                var rights = Commands.Many(i.Get("AccessRights") ?? "FullAccess").Aggregate(0, (m, r) => m | Rights(r));
                var ace = new CommonAce(AceFlags.ContainerInherit, i.Switch("Deny") ? AceQualifier.AccessDenied : AceQualifier.AccessAllowed, rights, sid, false, null);
                if (sd.DiscretionaryAcl == null) sd.DiscretionaryAcl = new RawAcl(2, 1);
                sd.DiscretionaryAcl.InsertAce(sd.DiscretionaryAcl.Count, ace);
            }
            var bytes = new byte[sd.BinaryLength]; sd.GetBinaryForm(bytes, 0);
            Write(Dn(e.Path), ("msExchMailboxSecurityDescriptor", bytes));
            return new PSObject().Note("Identity", Dn(e.Path)).Note("User", Interpreter.Text(who)).Note("AccessRights", Interpreter.Text(i.Get("AccessRights"))).Note("Deny", i.Switch("Deny"));
        }

        private static int Rights(object r)
        {
            if (r is int n) return n;
            var s = Interpreter.Text(r);
            if (s.StartsWith("0x", StringComparison.OrdinalIgnoreCase)) return Convert.ToInt32(s.Substring(2), 16);
            switch (s.ToLowerInvariant())
            {
                case "fullaccess": return 0x1;
                case "sendas": return 0x2;
                case "externalaccount": return 0x4;
                case "deleteitem": return 0x10000;
                case "readpermission": return 0x20000;
                case "changepermission": return 0x40000;
                case "changeowner": return 0x80000;
            }
            throw new RuntimeException($"Cannot convert value \"{s}\" to type \"MailboxRights\".", "ParameterArgumentTransformationError", ErrorCategory.InvalidArgument, s);
        }

        private SecurityIdentifier TrusteeSid(object who)
        {
            var s = Interpreter.Text(who);
            if (s.StartsWith("S-1-", StringComparison.OrdinalIgnoreCase)) return new SecurityIdentifier(s);
            var r = Search(DomainNC, $"(&(|(objectClass=user)(objectClass=group)){IdentityFilter(who)})", SearchScope.Subtree).FirstOrDefault();
            if (r == null || !(Binary(Dn(r.Path), "objectSid")["objectSid"] is byte[] b))
                throw new RuntimeException($"The user or group \"{s}\" couldn't be found.", "ManagementObjectNotFoundException", ErrorCategory.ObjectNotFound, s);
            return new SecurityIdentifier(b, 0);
        }

        private object UpdateGal(Invocation i)
        {
            var gal = i.Get("Identity", 0);
            var galDn = Interpreter.Text(gal is PSObject ? Interpreter.GetMember(gal, "DistinguishedName") : gal);
            if (string.IsNullOrEmpty(galDn)) throw new RuntimeException("The global address list wasn't specified.", "ParameterArgumentValidationError", ErrorCategory.InvalidArgument, gal);
            foreach (var r in Search(DomainNC, "(&(mailNickname=*)(!(msExchHideFromAddressLists=TRUE)))", SearchScope.Subtree))
            {
                var current = r.Properties.Contains("showInAddressBook") ? r.Properties["showInAddressBook"].Cast<object>().Select(Interpreter.Text).ToList() : new List<string>();
                if (!current.Contains(galDn, StringComparer.OrdinalIgnoreCase)) Write(Dn(r.Path), ("showInAddressBook", current.Concat(new[] { galDn }).ToArray()));
            }
            return null;
        }
    }
}
