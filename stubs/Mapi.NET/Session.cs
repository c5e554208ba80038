// Stand-in for the Mapi.NET library: profiles (a small file per user), sessions, logon and autodiscover over the on-disk store index.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Xml.Linq;
using Mapi.NET.Enums;
using Mapi.NET.Flags;
using Mapi.NET.Structs;
using Mapi.NET.Wrappers;

namespace Mapi.NET
{
    public class Session : IDisposable, COM.IMAPISession
    {
        string lastError = "";
        internal Session(Profiles.Profile p) { Profile = p; }
        public Profiles.Profile Profile { get; }
        public NetworkCredential LogonCredentials { get; set; }
        public bool LoggedOn { get; private set; }
        public COM.IMAPISession IMapiSession => this;
        public string GETLASTERROR() => lastError;

        // Logon succeeds when the profile's mailbox has a store on the profile's server (by name or address)
        // (a server's System Attendant needs only some store on that server).
        public HResult Logon(MapiLogonFlags flags)
        {
            var e = Disk.Find(Profile.MailboxDN) ?? Disk.Find(Profile.Smtp);
            var ok = e != null ? Disk.OnServer(e, Profile.Server) || Profile.Server == ""
                : (Profile.MailboxDN ?? "").EndsWith("/cn=Microsoft System Attendant", StringComparison.OrdinalIgnoreCase) && Disk.Entries().Any(x => Disk.OnServer(x, Profile.Server));
            lastError = ok ? "" : $": no mailbox {Profile.MailboxDN} on server {Profile.Server}";
            LoggedOn = ok;
            return new HResult { Code = ok ? 0 : (int)Mapi_Error.MAPI_E_LOGON_FAILED };
        }
        public void Logoff(int flags = 0) => LoggedOn = false;
        void Check() { if (!LoggedOn) throw new MapiException("Not logged on", Mapi_Error.MAPI_E_LOGON_FAILED); }

        // Opens a mailbox by legacyExchangeDN, mailbox GUID or SMTP address; it must live on the named server.
        public Store OpenExchangeMailbox(string mailbox, string server, PR_PROFILE_OPEN_FLAGS profileFlags, OpenMsgStoreFlags storeFlags, bool x)
        {
            Check();
            var e = Disk.Find(mailbox) ?? throw MapiException.NotFound("Mailbox " + mailbox);
            return Disk.OnServer(e, server) ? new Store(this, e) : throw new MapiException($"Mailbox {mailbox} is not on server {server}", Mapi_Error.MAPI_E_LOGON_FAILED);
        }
        public Store OpenExchangeMailbox(string mailbox, string autoDiscoverHost, NetworkCredential creds, PR_PROFILE_OPEN_FLAGS profileFlags, OpenMsgStoreFlags storeFlags, object x, bool y)
        {
            Check();
            return new Store(this, Disk.Find(mailbox, Profile.MailboxDN) ?? throw MapiException.NotFound("Mailbox " + mailbox));
        }
        public Store OpenDefaultStore(OpenMsgStoreFlags flags = 0) => OpenExchangeMailbox(Profile.MailboxDN, Profile.Server, 0, flags, true);

        class AddressBook : COM.IABContainer { public void Dispose() { } }
        public COM.IAddrBook GetAddrBook() => new AddressBook();
        public COM.IAddrBook GetAddrBook(OpenAddressBookFlags flags, IntPtr x) => new AddressBook();
        public GALCollection GetGALs(COM.IAddrBook book, bool x) => new GALCollection { new AddressBook() };
        // Resolves "X500:<legacyExchangeDN>", "SMTP:<address>" or a plain address against the store index.
        public (Recipient, ABResolveResults) ResolveAddress(COM.IABContainer container, string address)
        {
            var e = Disk.Find(address);
            return e == null ? ((Recipient)null, ABResolveResults.NoMatch) : (new Recipient(e[2], e[5], e[4]), ABResolveResults.SingleMatch);
        }
        public Recipient GetRecipient(COM.IAddrBook container, EntryID id)
        {
            var e = Disk.Find(id.AsAddressBookEntryID.X500) ?? throw MapiException.NotFound("Recipient " + id);
            return new Recipient(e[2], e[5], e[4]);
        }
        public void Dispose() => LoggedOn = false;
    }
}

namespace Mapi.NET.Profiles
{
    public class OutlookAnywereSettings
    {
        public PR_ROH_FLAGS Flags { get; set; }
        public PR_ROH_PROXY_AUTH_SCHEME AuthenticationType { get; set; }
        public string ServerName { get; set; }
        public bool UseCertificatePrincipalName { get; set; }
        public string CertificatePrincipalName { get; set; }
        public bool HttpFirstOnFast { get; set; }
        public bool HttpFirstOnSlow { get; set; }
        public bool UseRpcOnHttp { get; set; }
        public bool UseSslOnly { get; set; }
        public bool MutuallyAuthenticate { get; set; }
    }

    public class Profile
    {
        internal string[] F;
        internal Profile(string[] f) { F = f; }
        public string Name => F[0];
        internal string Server => F[1];
        internal string MailboxDN => F[3];
        internal string Smtp => F[4];
        public MsgServiceAdminWrapper AddExchangeMailbox(string server, string serverDN, string mailboxDN, OutlookAnywereSettings roh, bool encryptRpc = false, PropValue[] props = null, bool a = false, bool b = false, bool c = false, string d = "", string smtp = "")
        {
            F = new[] { Name, server ?? "", serverDN ?? "", mailboxDN ?? "", smtp ?? "" };
            Profiles.Save(this);
            return new MsgServiceAdminWrapper();
        }
        public bool AddExchangeMailboxFromADXInfo(AutoDiscoverUtils.AutoDiscoverInfo info, string host, string smtp, bool a, string b, OutlookAnywereSettings roh, string c, object d, NetworkCredential creds)
        {
            AddExchangeMailbox(info.Server, info.ServerDN, info.LegacyDN, roh, false, null, false, false, false, "", info.EmailAddress);
            return true;
        }
        public Session CreateSession() => new Session(this);
    }

    // Profiles of the current user: <stores root>/profiles/<user>.txt, one tab-separated line per profile
    // (name, server, server DN, mailbox DN, SMTP).
    public static class Profiles
    {
        static string File => Path.Combine(Disk.Root, "profiles", Environment.UserName + ".txt");
        static List<string[]> All() => System.IO.File.Exists(File) ? System.IO.File.ReadAllLines(File).Where(l => l.Length > 0).Select(l => l.Split('\t')).ToList() : new List<string[]>();
        static void Write(IEnumerable<string[]> all) { Directory.CreateDirectory(Path.GetDirectoryName(File)); System.IO.File.WriteAllLines(File, all.Select(f => string.Join("\t", f))); }
        internal static void Save(Profile p) => Write(All().Where(f => f[0] != p.Name).Concat(new[] { p.F }).ToList());
        public static IEnumerable<string> ProfileNames => All().Select(f => f[0]).ToList();
        public static bool ProfileExists(string name) => ProfileNames.Contains(name);
        public static Profile GetProfile(string name) => All().Where(f => f[0] == name).Select(f => new Profile(f)).FirstOrDefault() ?? throw MapiException.NotFound("Profile " + name);
        public static Profile CreateProfile(string name) { var p = new Profile(new[] { name, "", "", "", "" }); Save(p); return p; }
        public static Profile GetOrCreateProfile(string name) => ProfileExists(name) ? GetProfile(name) : CreateProfile(name);
        public static void DeleteProfile(string name) => Write(All().Where(f => f[0] != name).ToList());
    }
}

namespace Mapi.NET.Utils
{
    public static class Utils
    {
        public static void Initialize(bool multiThreaded, bool x = false) { }
        public static void Uninitialize(bool x = false) { }

        // Settings under HKCU\Software\Mapi.NET (Mono keeps the registry in ~/.mono).
        public static class Settings
        {
            public static T GetValue<T>(string name, T defaultValue)
            {
                var v = Microsoft.Win32.Registry.GetValue(@"HKEY_CURRENT_USER\Software\Mapi.NET", name, null);
                return v == null ? defaultValue : (T)Convert.ChangeType(v, typeof(T));
            }
        }
    }
}

namespace Mapi.NET
{
    // Autodiscover answers come from the store index (and the directories, see Disk.Find); Outlook facts from MAPI_OUTLOOK_VERSION (default 16.0.0.0).
    public static class AutoDiscoverUtils
    {
        public static Tuple<string, Version> OutlookExe => Tuple.Create("OUTLOOK.EXE", new Version(Environment.GetEnvironmentVariable("MAPI_OUTLOOK_VERSION") is string v && v.Length > 0 ? v : "16.0.0.0"));
        public static string OfficeVersion => OutlookExe.Item2.Major + ".0";
        public static string OutlookExeBitness => Environment.Is64BitProcess ? "x64" : "x86";
        public static bool MapiHttpDisabled => Convert.ToInt32(Microsoft.Win32.Registry.GetValue(@"HKEY_CURRENT_USER\Software\Microsoft\Exchange", "MapiHttpDisabled", 0) ?? 0) != 0;
        public static bool OutlookSupportsMapiHttp() => OutlookExe.Item2.Major >= 15 && !MapiHttpDisabled;

        public static string GetAutodiscoverXML(string address, string hostOrUrl, NetworkCredential creds, bool mapiHttp, string x, bool y, bool z, object w)
        {
            var e = Disk.Find(address);
            if (e == null) return "AUTODISCOVER ERROR: no mailbox for " + address;
            var host = e.Length > 6 && e[6] != "" ? e[6] : e[1]; // the server's address where the store index knows it
            var proto = new XElement("Account", new XElement("Protocol", new XElement("Type", "EXCH"), new XElement("Server", host), new XElement("ServerDN", "")),
                new XElement("Protocol", new XElement("Type", "EXPR"), new XElement("Server", host)));
            if (mapiHttp) proto.Add(new XElement("Protocol", new XAttribute("Type", "mapiHttp"), new XElement("MailStore", new XElement("InternalUrl", $"https://{host}/mapi/emsmdb/?MailboxId={e[3]}"), new XElement("ExternalUrl", $"https://{host}/mapi/emsmdb/?MailboxId={e[3]}"))));
            return new XElement("Autodiscover", new XElement("Response", new XElement("User", new XElement("DisplayName", e[5]), new XElement("LegacyDN", e[2]), new XElement("AutoDiscoverSMTPAddress", e[4])), proto)).ToString();
        }
        public static string GetO365AutodiscoverXML(string upn, NetworkCredential creds, bool x) =>
            GetAutodiscoverXML(upn, "outlook.office365.com", creds, true, "", false, false, null) is string s && !s.StartsWith("AUTODISCOVER ERROR") ? s : throw new MapiException("Autodiscover failed for " + upn, Mapi_Error.MAPI_E_NOT_FOUND);
        public static AutoDiscoverInfo GetAutoDiscoverInfo(string address, string url, NetworkCredential creds, bool mapiHttp, string x, bool y) => AutoDiscoverInfo.FromXML(GetAutodiscoverXML(address, url, creds, mapiHttp, x, y, false, null), address, null);
        public class ModernAuthToken { public string UPN { get; internal set; } public string AuthToken { get; internal set; } }
        // A token for a tenant user whose password the tenant directory stand-in accepts on a bind (an empty password would bind anonymously).
        public static ModernAuthToken GetModernAuthToken(string upn, string password, object x)
        {
            try
            {
                if (string.IsNullOrEmpty(password)) throw new ArgumentException("no password");
                string host = Disk.Host("TENANT");
                var user = new System.DirectoryServices.DirectorySearcher(new System.DirectoryServices.DirectoryEntry("GC" + host), "(userPrincipalName=" + Disk.Esc(upn) + ")").FindOne() ?? throw new ArgumentException("no tenant user");
                new System.DirectoryServices.DirectoryEntry("LDAP" + host + "/RootDSE", (string)user.Properties["distinguishedName"][0], password).RefreshCache();
            }
            catch (Exception e) { throw new MapiException("Modern authentication failed for " + upn + ": " + e.Message, Mapi_Error.MAPI_E_LOGON_FAILED); }
            return new ModernAuthToken { UPN = upn, AuthToken = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(upn)) };
        }

        static string Val(string xml, string name) => XElement.Parse(xml).Descendants(name).Select(e => e.Value).FirstOrDefault() ?? "";
        public static bool ExchangeSupportsMapiHttp(string xml) => !xml.StartsWith("AUTODISCOVER ERROR") && XElement.Parse(xml).Descendants("MailStore").Any();
        public static string ServerFromADXml(string xml) => Val(xml, "Server");
        public static string ServerExprFromADXml(string xml) => XElement.Parse(xml).Descendants("Protocol").Where(p => (string)p.Element("Type") == "EXPR").Select(p => (string)p.Element("Server")).FirstOrDefault() ?? "";
        public static string EmailAddressFromADXml(string xml) => Val(xml, "AutoDiscoverSMTPAddress");
        public static bool MSOnlineFromADXml(string xml) => ServerFromADXml(xml).EndsWith("outlook.com", StringComparison.OrdinalIgnoreCase);

        public class MapiHttpInfo { public Uri MapiHttpInternalMailboxUrl { get; set; } public Uri MapiHttpExternalMailboxUrl { get; set; } }

        public class AutoDiscoverInfo
        {
            public string EmailAddress { get; private set; }
            internal string Server, ServerDN, LegacyDN;
            public List<MapiHttpInfo> mapiHTTP { get; } = new List<MapiHttpInfo>();
            public bool IsMapiHttp => mapiHTTP.Count > 0;
            public bool IsOffice365 => (Server ?? "").EndsWith("outlook.com", StringComparison.OrdinalIgnoreCase);
            public static AutoDiscoverInfo FromXML(string xml, string address, object x, string y = "")
            {
                if (xml.StartsWith("AUTODISCOVER ERROR")) throw new MapiException(xml, Mapi_Error.MAPI_E_NOT_FOUND);
                var i = new AutoDiscoverInfo { EmailAddress = EmailAddressFromADXml(xml), Server = ServerFromADXml(xml), ServerDN = Val(xml, "ServerDN"), LegacyDN = Val(xml, "LegacyDN") };
                i.mapiHTTP.AddRange(XElement.Parse(xml).Descendants("MailStore").Select(m => new MapiHttpInfo { MapiHttpInternalMailboxUrl = new Uri((string)m.Element("InternalUrl")), MapiHttpExternalMailboxUrl = new Uri((string)m.Element("ExternalUrl")) }));
                return i;
            }
        }
    }
}
