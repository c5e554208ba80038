// Stand-in for System.DirectoryServices (ADSI paths, binds, typed values and errors) over Novell.Directory.Ldap, for the slapd stand-in directory in stubs/directory.
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using Novell.Directory.Ldap;

[assembly: System.Reflection.AssemblyVersion("4.0.0.0")]

namespace System.DirectoryServices
{
    internal sealed class AdsPath
    {
        public string Scheme = "LDAP", Server, Dn = "";
        /// <summary>
        /// With no server, the host comes from an environment variable or a fixed address, whereas
        /// real ADSI serverless binding locates a domain controller of the caller's domain.
        /// </summary>
        public string Host => Server == null ? (Environment.GetEnvironmentVariable("ELLERIX_DEFAULT_DC") ?? "127.0.0.2") : Server.Split(':')[0];
        public int Port => Server != null && Server.Contains(":") ? int.Parse(Server.Split(':')[1]) : Scheme == "GC" ? 3268 : 389;
        public bool IsRootDse => Dn.Equals("RootDSE", StringComparison.OrdinalIgnoreCase);

        public static AdsPath Parse(string path)
        {
            var p = new AdsPath();
            if (string.IsNullOrEmpty(path)) return p;
            int i = path.IndexOf("://", StringComparison.Ordinal);
            if (i < 0) throw new COMException("Unknown error (0x80005000)", unchecked((int)0x80005000));
            p.Scheme = path.Substring(0, i).ToUpperInvariant();
            string rest = path.Substring(i + 3);
            int s = rest.IndexOf('/');
            string first = s < 0 ? rest : rest.Substring(0, s);
            if (first.Contains("=") || first.Equals("RootDSE", StringComparison.OrdinalIgnoreCase)) p.Dn = rest;
            else { p.Server = first.Length == 0 ? null : first; p.Dn = s < 0 ? "" : rest.Substring(s + 1); }
            return p;
        }

        public string For(string dn) => Scheme + "://" + (Server == null ? "" : Server + (dn.Length > 0 ? "/" : "")) + dn;
    }

    internal enum Kind { Text, Binary, Integer, Dn }

    internal static class LdapLink
    {
        static readonly Dictionary<string, LdapConnection> pool = new Dictionary<string, LdapConnection>();
        static readonly Dictionary<string, Dictionary<string, Kind>> kinds = new Dictionary<string, Dictionary<string, Kind>>();
        static readonly Dictionary<string, Dictionary<string, string>> classes = new Dictionary<string, Dictionary<string, string>>();

        public static LdapConnection Connect(AdsPath p, NetworkCredential cred)
        {
            string user = cred?.UserName ?? "", pw = cred?.Password ?? "";
            string key = p.Host + "|" + p.Port + "|" + user + "|" + pw;
            lock (pool)
            {
                if (pool.TryGetValue(key, out var c) && c.Connected) return c;
                c = new LdapConnection();
                Try(() =>
                {
                    c.Connect(p.Host, p.Port);
                    // Credentials go in an LDAP v3 simple bind, and no user means an anonymous
                    // connection, whereas real ADSI by default binds with Windows negotiate
                    // authentication, as the current user when none is given.
                    if (user.Length > 0) c.Bind(3, UserDn(c, user), pw);
                    return 0;
                });
                pool[key] = c;
                return c;
            }
        }

        // DOMAIN\user, user@dns and bare names are looked up anonymously, as the code passes them to AD.
        static string UserDn(LdapConnection c, string user)
        {
            if (user.Contains("=")) return user;
            string sam = user.Contains("\\") ? user.Substring(user.IndexOf('\\') + 1) : user.Split('@')[0];
            string filter = "(|(sAMAccountName=" + Escape(sam) + ")(userPrincipalName=" + Escape(user) + "))";
            foreach (string nc in c.Read("", new[] { "namingContexts" }).getAttribute("namingContexts")?.StringValueArray ?? new string[0])
            {
                var r = c.Search(nc, LdapConnection.SCOPE_SUB, filter, new[] { "1.1" }, false);
                if (r.hasMore()) return r.next().DN;
            }
            return user;
        }

        public static string Escape(string v) => Regex.Replace(v, @"[*()\\\x00]", m => "\\" + ((int)m.Value[0]).ToString("x2"));

        public static T Try<T>(Func<T> f)
        {
            try { return f(); }
            catch (LdapException e) { throw Error(e); }
        }

        public static Exception Error(LdapException e)
        {
            int rc = e.ResultCode;
            string msg = string.IsNullOrEmpty(e.LdapErrorMessage) ? e.Message : e.Message + " " + e.LdapErrorMessage;
            if (rc == LdapException.CONNECT_ERROR || rc == LdapException.SERVER_DOWN)
                return new COMException("The server is not operational.", unchecked((int)0x8007203A));
            int win32;
            switch (rc)
            {
                case LdapException.NO_SUCH_OBJECT: win32 = 8240; break;
                case LdapException.UNWILLING_TO_PERFORM: win32 = 8245; break;
                case LdapException.ENTRY_ALREADY_EXISTS: win32 = 5010; break;
                case LdapException.INVALID_CREDENTIALS: win32 = 1326; break;
                case LdapException.INSUFFICIENT_ACCESS_RIGHTS: win32 = 8344; break;
                case LdapException.NO_SUCH_ATTRIBUTE: win32 = 8202; break;
                case LdapException.ATTRIBUTE_OR_VALUE_EXISTS: win32 = 8205; break;
                case LdapException.CONSTRAINT_VIOLATION: win32 = 8239; break;
                case LdapException.OBJECT_CLASS_VIOLATION: win32 = 8212; break;
                case LdapException.NOT_ALLOWED_ON_NONLEAF: win32 = 8213; break;
                default: win32 = 8192 + rc; break;
            }
            return new DirectoryServicesCOMException(msg, unchecked((int)0x80070000) | win32, rc == LdapException.NO_SUCH_OBJECT ? 8333 : win32, e.LdapErrorMessage);
        }

        static void LoadSchema(LdapConnection c, string server)
        {
            if (kinds.ContainsKey(server)) return;
            var e = Try(() => c.Read("cn=Subschema", new[] { "attributeTypes", "objectClasses" }));
            var syntax = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            var sup = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string d in e.getAttribute("attributeTypes").StringValueArray)
                foreach (string n in Names(d))
                {
                    syntax[n] = Regex.Match(d, @"SYNTAX\s+'?([0-9.]+)").Groups[1].Value;
                    sup[n] = Regex.Match(d, @"\bSUP\s+'?([\w-]+)").Groups[1].Value;
                }
            var k = new Dictionary<string, Kind>(StringComparer.OrdinalIgnoreCase);
            foreach (string n in syntax.Keys)
            {
                string a = n, s = syntax[a];
                for (int i = 0; s.Length == 0 && sup[a].Length > 0 && syntax.ContainsKey(sup[a]) && i < 10; i++) s = syntax[a = sup[a]];
                k[n] = s == "1.3.6.1.4.1.1466.115.121.1.27" ? Kind.Integer : s == "1.3.6.1.4.1.1466.115.121.1.12" ? Kind.Dn
                    : new[] { "40", "5", "8", "28" }.Contains(s.Split('.').Last()) && s.StartsWith("1.3.6.1.4.1.1466.115.121.1.") ? Kind.Binary : Kind.Text;
            }
            var oc = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string d in e.getAttribute("objectClasses").StringValueArray)
                foreach (string n in Names(d))
                    oc[n] = (d.Contains(" AUXILIARY") ? "aux " : "") + Regex.Match(d, @"\bSUP\s+'?([\w-]+)").Groups[1].Value;
            kinds[server] = k;
            classes[server] = oc;
        }

        static IEnumerable<string> Names(string def)
        {
            var m = Regex.Match(def, @"NAME\s+(\(([^)]*)\)|'[^']*')");
            return Regex.Matches(m.Groups[1].Value, "'([^']*)'").Cast<Match>().Select(x => x.Groups[1].Value);
        }

        public static Kind KindOf(LdapConnection c, AdsPath p, string attr)
        {
            string server = p.Host + ":" + p.Port;
            lock (kinds) { LoadSchema(c, server); return kinds[server].TryGetValue(attr.Split(';')[0], out var k) ? k : Kind.Text; }
        }

        static Dictionary<string, string> Classes(LdapConnection c, AdsPath p)
        {
            string server = p.Host + ":" + p.Port;
            lock (kinds) { LoadSchema(c, server); return classes[server]; }
        }

        // The most specific structural class: the one no other listed class derives from.
        public static string MostSpecific(LdapConnection c, AdsPath p, IList<object> objectClasses)
        {
            var oc = Classes(c, p);
            var names = objectClasses.Cast<string>().Where(n => !(oc.TryGetValue(n, out var d) && d.StartsWith("aux "))).ToList();
            var supers = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "top" };
            foreach (string n in names)
                for (string s = n, d; oc.TryGetValue(s, out d) && (s = d.Replace("aux ", "")).Length > 0;) supers.Add(s);
            return names.LastOrDefault(n => !supers.Contains(n)) ?? names.LastOrDefault() ?? "";
        }

        public static bool IsA(LdapConnection c, AdsPath p, string cls, string ancestor)
        {
            var oc = Classes(c, p);
            for (string s = cls, d; s.Length > 0; s = oc.TryGetValue(s, out d) ? d.Replace("aux ", "") : "")
                if (s.Equals(ancestor, StringComparison.OrdinalIgnoreCase)) return true;
            return false;
        }

        public static object FromLdap(sbyte[] raw, Kind k)
        {
            var b = new byte[raw.Length];
            Buffer.BlockCopy(raw, 0, b, 0, b.Length);
            if (k == Kind.Binary) return b;
            string s = Encoding.UTF8.GetString(b);
            if (k == Kind.Dn) return Pretty(s);
            // Integer-syntax values come back as int when they fit and as long otherwise, while
            // the real DirectorySearcher returns large-integer attributes such as pwdLastSet as
            // long even when small.
            if (k == Kind.Integer && long.TryParse(s, out long l)) return l >= int.MinValue && l <= int.MaxValue ? (object)(int)l : l;
            return s;
        }

        // Attribute types in upper case, as AD writes DNs ("cn=x,dc=y" from slapd gives "CN=x,DC=y").
        public static string Pretty(string dn) => Regex.Replace(dn, @"(^|(?<!\\),)\s*([A-Za-z][\w-]*)=", m => m.Groups[1].Value + m.Groups[2].Value.ToUpperInvariant() + "=");

        public static sbyte[] ToLdap(object v)
        {
            if (v is Guid g) v = g.ToByteArray();
            if (v is byte[] b)
            {
                var r = new sbyte[b.Length];
                Buffer.BlockCopy(b, 0, r, 0, b.Length);
                return r;
            }
            if (v is bool t) v = t ? "TRUE" : "FALSE";
            else if (v is Enum) v = Convert.ToInt64(v);
            return ToLdap(Encoding.UTF8.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)));
        }

        public static LdapSearchResults Search(LdapConnection c, string dn, int scope, string filter, string[] attrs, int max = 0)
        {
            // Referrals are never followed here, whereas the real searcher chases external
            // referrals by default.
            var cons = new LdapSearchConstraints { MaxResults = max, BatchSize = 0, ReferralFollowing = false };
            return Try(() => c.Search(dn, scope, filter, attrs, false, cons));
        }

        public static List<LdapEntry> All(LdapSearchResults r)
        {
            var list = new List<LdapEntry>();
            try { while (r.hasMore()) list.Add(r.next()); }
            catch (LdapException e) when (e.ResultCode == LdapException.SIZE_LIMIT_EXCEEDED) { }
            catch (LdapException e) { throw Error(e); }
            return list;
        }

        public static string Parent(string dn)
        {
            for (int i = 0; i < dn.Length; i++)
                if (dn[i] == '\\') i++;
                else if (dn[i] == ',') return dn.Substring(i + 1);
            return "";
        }
    }
}
