// Stand-in for the Exchange Online cmdlets on groups, Send As, CAS and auto-reply settings: each reads or writes the tenant (or on-premises) directory and mail store stand-ins.
using System.Collections.Generic;
using System.DirectoryServices;
using System.Linq;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Text.RegularExpressions;

namespace System.Management.Automation
{
    internal sealed class MemberAlreadyExistsException : RuntimeException
    {
        internal MemberAlreadyExistsException(string message) : base(message, "MemberAlreadyExists", ErrorCategory.InvalidOperation, null) { }
    }

    internal sealed partial class Exchange
    {
        private const string Groups = "(objectClass=group)(mailNickname=*)";
        private static readonly Guid SendAsRight = new Guid("ab721a54-1e2f-11d0-9819-00aa0040529b");

        private void Ldap(Action<dynamic> op) { var c = Ldap(); try { op(c); } finally { Disconnect(c); } }

        internal void Add(string dn, params (string attr, object value)[] attrs) => Ldap(c =>
        {
            var asm = ((object)c).GetType().Assembly;
            dynamic set = Activator.CreateInstance(asm.GetType("Novell.Directory.Ldap.LdapAttributeSet"));
            foreach (var (a, v) in attrs) if (v != null) set.Add(Attr(asm, a, v));
            c.Add((dynamic)Activator.CreateInstance(asm.GetType("Novell.Directory.Ldap.LdapEntry"), dn, set));
        });

        private static string Now => DateTime.UtcNow.ToString("yyyyMMddHHmmss") + ".0Z";
        private static string RdnEsc(string v) => Regex.Replace(v, @"([\\,+""<>;=])", @"\$1");
        private static byte[] CloudSid(Guid g)
        {
            var b = g.ToByteArray();
            var sid = new SecurityIdentifier($"S-1-12-1-{BitConverter.ToUInt32(b, 0)}-{BitConverter.ToUInt32(b, 4)}-{BitConverter.ToUInt32(b, 8)}-{BitConverter.ToUInt32(b, 12)}");
            var bytes = new byte[sid.BinaryLength]; sid.GetBinaryForm(bytes, 0); return bytes;
        }
        private static string[] All(SearchResult r, string a) => r.Properties.Contains(a) ? r.Properties[a].Cast<object>().Select(v => v is byte[] b ? Text.Encoding.UTF8.GetString(b) : v.ToString()).ToArray() : new string[0];
        private static bool IsGroup(SearchResult r) => All(r, "objectClass").Contains("group", StringComparer.OrdinalIgnoreCase);

        private PSObject GroupObject(SearchResult r)
        {
            int.TryParse(Str(r, "groupType"), out var gt);
            var type = gt < 0 ? "MailUniversalSecurityGroup" : "MailUniversalDistributionGroup";
            return RecipientObject(r, "DistributionGroup").Note("RecipientType", type).Note("RecipientTypeDetails", type).Note("GroupType", gt < 0 ? "Universal, SecurityEnabled" : "Universal");
        }

        private object NewGroup(Invocation i)
        {
            var name = i.Str("Name", 0);
            if (Search(DomainNC, $"(cn={Esc(name)})", SearchScope.Subtree).Any())
                throw new RuntimeException($"The name \"{name}\" is already being used. Please try another name.", "ADObjectAlreadyExistsException", ErrorCategory.InvalidOperation, name);
            var alias = i.Str("Alias") ?? Regex.Replace(name, @"[^A-Za-z0-9._-]", "");
            var security = string.Equals(i.Str("Type"), "Security", StringComparison.OrdinalIgnoreCase);
            var org = One("(objectClass=msExchOrganizationContainer)", "organization", "");
            var smtp = alias + "@" + AcceptedDomain();
            var dn = $"CN={RdnEsc(name)},{i.Str("OrganizationalUnit") ?? "CN=Users," + DomainNC}";
            var g = Guid.NewGuid();
            Add(dn, ("objectClass", "group"), ("objectCategory", "group"), ("cn", name), ("name", name), ("sAMAccountName", alias), ("objectGUID", g.ToByteArray()),
                ("whenCreated", Now), ("groupType", security ? -2147483640 : 8), ("displayName", i.Str("DisplayName") ?? name), ("mailNickname", alias), ("mail", smtp), ("proxyAddresses", "SMTP:" + smtp),
                ("legacyExchangeDN", (Str(org, "legacyExchangeDN") ?? "/o=" + Cn(Dn(org.Path))) + "/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=" + alias),
                ("msExchRecipientTypeDetails", security ? 1024 : 256), ("msExchRecipientDisplayType", security ? 1073741833 : 1));
            if (Server == CloudServer) Write(dn, ("objectSid", CloudSid(g)));
            return GroupObject(Search(dn, "(objectClass=*)", SearchScope.Base).First());
        }

        private string MemberDn(object m) => Dn((Search(DomainNC, $"(&(|(objectClass=user)(objectClass=group)){IdentityFilter(m)})", SearchScope.Subtree).FirstOrDefault()
            ?? throw new RuntimeException($"Couldn't find object \"{Interpreter.Text(m)}\". Please make sure that it was spelled correctly or specify a different object.", "ManagementObjectNotFoundException", ErrorCategory.ObjectNotFound, m)).Path);

        private object GroupMembers(Invocation i, bool add)
        {
            var g = Recipient(i, Groups, "distribution group");
            var members = All(g, "member").ToList();
            var given = Commands.Many(i.Get(add ? "Member" : "Members")).Select(MemberDn).ToList();
            if (!add) members = given;
            foreach (var dn in add ? given : new List<string>())
            {
                if (members.Contains(dn, StringComparer.OrdinalIgnoreCase))
                    throw new MemberAlreadyExistsException($"The recipient \"{Interpreter.Text(i.Get("Member"))}\" is already a member of the group \"{Cn(Dn(g.Path))}\".");
                members.Add(dn);
            }
            if (members.Count > 0 || g.Properties.Contains("member")) Write(Dn(g.Path), ("member", members.Count == 0 ? null : members.ToArray()));
            return null;
        }

        private object AddSendAs(Invocation i)
        {
            var r = Recipient(i, "(|(objectClass=user)(objectClass=group))(mailNickname=*)", "recipient");
            var trustee = i.Get("Trustee");
            var sid = TrusteeSid(trustee);
            var sdBytes = Binary(Dn(r.Path), "nTSecurityDescriptor")["nTSecurityDescriptor"];
            var system = new SecurityIdentifier(WellKnownSidType.LocalSystemSid, null);
            var sd = sdBytes != null ? new RawSecurityDescriptor(sdBytes, 0) : new RawSecurityDescriptor(ControlFlags.DiscretionaryAclPresent | ControlFlags.SelfRelative, system, system, null, new RawAcl(4, 1));
            if (sd.DiscretionaryAcl == null) sd.DiscretionaryAcl = new RawAcl(4, 1);
            sd.DiscretionaryAcl.InsertAce(sd.DiscretionaryAcl.Count, new ObjectAce(AceFlags.None, AceQualifier.AccessAllowed, 0x100, sid, ObjectAceFlags.ObjectAceTypePresent, SendAsRight, Guid.Empty, false, null));
            var bytes = new byte[sd.BinaryLength]; sd.GetBinaryForm(bytes, 0);
            Write(Dn(r.Path), ("nTSecurityDescriptor", bytes));
            return new PSObject().Note("Identity", Cn(Dn(r.Path))).Note("Trustee", Interpreter.Text(trustee)).Note("AccessControlType", "Allow").Note("AccessRights", new[] { "SendAs" }).Note("IsInherited", false).Note("InheritanceType", "None");
        }

        private object SetCas(Invocation i)
        {
            var r = Recipient(i, "(homeMDB=*)", "mailbox");
            var settings = All(r, "protocolSettings").ToList();
            var changes = new List<(string, object)>();
            foreach (var kv in i.Named)
            {
                var key = kv.Key.ToLowerInvariant();
                var proto = key == "imapenabled" ? "IMAP4" : key == "popenabled" ? "POP3" : key == "owaenabled" ? "HTTP" : key == "mapienabled" ? "MAPI" : null;
                if (key == "identity" || key == "confirm" || key == "erroraction") continue;
                if (key == "activesyncenabled") { changes.Add(("msExchOmaAdminWirelessEnable", Interpreter.IsTrue(kv.Value) ? 0 : 7)); continue; }
                // Only the four protocol switches and ActiveSyncEnabled are accepted here, and of
                // the common parameters only Confirm and ErrorAction are skipped. Any other name
                // throws NamedParameterNotFound, including other Set-CASMailbox parameters and
                // common parameters such as WhatIf or Verbose, all of which the Exchange cmdlet
                // accepts.
                if (proto == null) throw new RuntimeException($"A parameter cannot be found that matches parameter name '{kv.Key}'.", "NamedParameterNotFound", ErrorCategory.InvalidArgument, kv.Key);
                settings.RemoveAll(v => v.StartsWith(proto + "§", StringComparison.OrdinalIgnoreCase));
                settings.Add(proto + "§" + (Interpreter.IsTrue(kv.Value) ? 1 : 0));
                if (!changes.Any(c => c.Item1 == "protocolSettings")) changes.Add(("protocolSettings", settings));
            }
            if (changes.Count > 0) Write(Dn(r.Path), changes.ToArray());
            return null;
        }

        private object SetAutoReply(Invocation i)
        {
            var r = Recipient(i, "(homeMDB=*)", "mailbox");
            var state = Interpreter.Text(i.Get("AutoReplyState"));
            var k = Array.FindIndex(new[] { "Disabled", "Enabled", "Scheduled" }, s => s.Equals(state, StringComparison.OrdinalIgnoreCase));
            if (k < 0 && !int.TryParse(state, out k) || k < 0 || k > 2)
                throw new RuntimeException($"Cannot convert value \"{state}\" to type \"OofState\".", "ParameterArgumentTransformationError", ErrorCategory.InvalidArgument, state);
            var mailbox = Str(r, "legacyExchangeDN");
            var name = "oof-" + Guid.NewGuid().ToString("N");
            var p = Mapi.NET.Profiles.Profiles.CreateProfile(name);
            try
            {
                p.AddExchangeMailbox("", "", mailbox, null);
                using (var s = p.CreateSession())
                {
                    if (!s.Logon(0).Success) throw new RuntimeException($"The mailbox '{Interpreter.Text(i.Get("Identity", 0))}' couldn't be opened{s.GETLASTERROR()}", "MailboxNotFound", ErrorCategory.ObjectNotFound, mailbox);
                    // Scheduled sets the same plain OutOfOffice flag as Enabled. StartTime,
                    // EndTime and the internal and external messages are never read. The Exchange
                    // cmdlet stores the reply messages and sends Scheduled replies only between
                    // StartTime and EndTime.
                    s.OpenExchangeMailbox(mailbox, "", null, 0, 0, null, false).OutOfOffice = k != 0;
                }
            }
            finally { Mapi.NET.Profiles.Profiles.DeleteProfile(name); }
            return null;
        }
    }
}
