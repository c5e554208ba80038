// Stand-in for the Mapi.NET library: mailbox stores kept on disk, one directory per mailbox, folders as subdirectories, one file per message.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Mapi.NET.EIDs;
using Mapi.NET.Enums;
using Mapi.NET.Flags;
using Mapi.NET.Structs;
using Mapi.NET.Wrappers;

namespace Mapi.NET
{
    // Stores root: index.txt has one line per mailbox: store GUID, server, legacyExchangeDN, mailbox GUID, SMTP, display name, server's RPC address.
    internal static class Disk
    {
        internal static string Root => Environment.GetEnvironmentVariable("MAPI_STORES_ROOT") is string r && r.Length > 0 ? r
            : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".mapi-stores");
        internal static string Index => Path.Combine(Root, "index.txt");
        internal static List<string[]> Entries() => File.Exists(Index) ? File.ReadAllLines(Index).Where(l => l.Length > 0).Select(l => l.Split('\t')).ToList() : new List<string[]>();
        static string Key(string v) => Guid.TryParse(v, out var g) ? g.ToString() : v.ToLowerInvariant();
        // A mailbox by legacyExchangeDN ("X500:" optional), mailbox GUID or SMTP address ("SMTP:" optional).
        // With a nearDN, a mailbox of the same organisation (/o=) as that DN comes first (an address can be on both sides of a cross-org move).
        // A mailbox without a store (or only in another organisation than nearDN's) is looked up in the directories, as Exchange answers from them.
        internal static string[] Find(string key, string nearDN = null)
        {
            if (string.IsNullOrEmpty(key)) return null;
            key = System.Text.RegularExpressions.Regex.Replace(key, "^(SMTP|X500):", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            var e = Indexed(key, nearDN);
            return e != null && (nearDN == null || Org(e[2]) == Org(nearDN)) ? e : FromDirectory(key, nearDN) ?? e;
        }
        internal static string[] Indexed(string key, string nearDN = null) => Entries().Where(x => x.Skip(2).Take(3).Any(v => Key(v) == Key(key))).OrderBy(x => nearDN != null && Org(x[2]) == Org(nearDN) ? 0 : 1).FirstOrDefault();
        // The directory stand-ins (as stubs/directory/directory.sh starts them), "://<address>:<LDAP port>".
        internal static string Host(string org) => "://" + (Environment.GetEnvironmentVariable("ELLERIX_" + org + "_IP") ?? (org == "SOURCE" ? "127.0.0.2" : org == "TARGET" ? "127.0.0.3" : "127.0.0.4"))
            + ":" + (int.TryParse(Environment.GetEnvironmentVariable("ELLERIX_LDAP_PORT"), out int port) ? port : 389);
        internal static string Esc(string v) => System.Text.RegularExpressions.Regex.Replace(v, @"[*()\\\x00]", m => "\\" + ((int)m.Value[0]).ToString("x2"));
        // A mailbox-enabled object (homeMDB) whose legacyExchangeDN, mailbox GUID or SMTP address is the key gets its store at its first use,
        // on its database's server (with that server's RPC address), with the object's own mailbox GUID.
        static string[] FromDirectory(string key, string nearDN)
        {
            var filter = "(&(homeMDB=*)(|" + (Guid.TryParse(key, out var g) ? "(msExchMailboxGuid=" + string.Concat(g.ToByteArray().Select(b => "\\" + b.ToString("x2"))) + ")"
                : $"(legacyExchangeDN={Esc(key)})(mail={Esc(key)})(proxyAddresses=smtp:{Esc(key)})") + "))";
            var found = new[] { "SOURCE", "TARGET", "TENANT" }.Select(o => { try { return (o, r: new System.DirectoryServices.DirectorySearcher(new System.DirectoryServices.DirectoryEntry("GC" + Host(o)), filter).FindOne()); } catch (Exception) { return (o, r: null); } })
                .Where(x => x.r != null).OrderBy(x => nearDN != null && Org(Str(x.r.Properties, "legacyExchangeDN")) == Org(nearDN) ? 0 : 1).FirstOrDefault();
            return found.r == null ? null : Create(found.r.Properties, "LDAP" + Host(found.o) + "/");
        }
        static string[] Create(System.DirectoryServices.ResultPropertyCollection p, string ldap)
        {
            string server = "", address = "";
            try
            {
                var db = new System.DirectoryServices.DirectoryEntry(ldap + Str(p, "homeMDB"));
                var s = new System.DirectoryServices.DirectoryEntry(ldap + (string)db.Properties["msExchOwningServer"].Value);
                server = (string)s.Properties["cn"].Value;
                address = s.Properties["networkAddress"].Cast<string>().Where(a => a.StartsWith("ncacn_ip_tcp:")).Select(a => a.Substring(13)).FirstOrDefault() ?? "";
            }
            catch (Exception) { }
            var guid = p["msExchMailboxGuid"].Count > 0 ? new Guid((byte[])p["msExchMailboxGuid"][0]) : Guid.Empty;
            var dir = Store.CreateMailboxStore(Str(p, "legacyExchangeDN"), guid, server, Str(p, "mail"), Str(p, "displayName"), address);
            return Entries().First(x => Path.Combine(Root, x[0]) == dir);
        }
        static string Str(System.DirectoryServices.ResultPropertyCollection p, string name) => p[name].Count > 0 ? p[name][0].ToString() : "";
        static string Org(string dn) => System.Text.RegularExpressions.Regex.Match(dn ?? "", "^/o=[^/]*", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Value.ToLowerInvariant();
        // Host names match on their first label; a store's server may also come as "<server>/cn=Microsoft Private MDB".
        internal static bool SameServer(string a, string b) => string.Equals((a ?? "").Split('.', '/')[0], (b ?? "").Split('.', '/')[0], StringComparison.OrdinalIgnoreCase);
        // A store is on its server, named or by its RPC address (index column 7, where known).
        internal static bool OnServer(string[] e, string server) => e.Skip(1).Take(1).Concat(e.Skip(6)).Any(a => SameServer(a, server));
    }

    public class Store : MapiProps
    {
        public enum WellKnownFolderTypes { ipm_subtree, IPMFolder = ipm_subtree, inbox, outbox, sent_items, deleted_items, calendar, journal, notes, tasks, drafts, junkemail, contacts, SearchFolders, FreeBusy }
        static readonly string[] Names = { "Top of Information Store", "Inbox", "Outbox", "Sent Items", "Deleted Items", "Calendar", "Journal", "Notes", "Tasks", "Drafts", "Junk E-mail", "Contacts", "Finder", "Freebusy Data" };
        static readonly string[] Classes = { "", "IPF.Note", "IPF.Note", "IPF.Note", "IPF.Note", "IPF.Appointment", "IPF.Journal", "IPF.StickyNote", "IPF.Task", "IPF.Note", "IPF.Note", "IPF.Contact", "", "" };

        internal readonly string Dir; internal readonly Guid G; readonly string[] entry;
        internal Store(Session s, string[] e) { Session = s; entry = e; G = Guid.Parse(e[0]); Dir = Path.Combine(Disk.Root, e[0]); P = Bag.Load(Path.Combine(Dir, "store.props")); }

        // Creates (or returns) the store of a mailbox with its standard folders; used by the Exchange stand-ins when a mailbox is enabled, and by Disk.Find.
        public static string CreateMailboxStore(string legacyExchangeDN, Guid mailboxGuid, string server, string smtp = "", string displayName = "", string serverAddress = "")
        {
            var e = Disk.Indexed(legacyExchangeDN) ?? (mailboxGuid == Guid.Empty ? null : Disk.Indexed(mailboxGuid.ToString()));
            if (e != null) return Path.Combine(Disk.Root, e[0]);
            var g = Guid.NewGuid();
            var dir = Path.Combine(Disk.Root, g.ToString("N"));
            Directory.CreateDirectory(dir);
            var p = new Dictionary<string, object> { [K(0x3001001F)] = "Mailbox - " + displayName, ["owner"] = displayName, [K(0x661D000B)] = false };
            Bag.Save(Path.Combine(dir, "folder.props"), new Dictionary<string, object> { [K(0x3001001F)] = "" });
            string ipm = null;
            for (int i = 0; i < Names.Length; i++)
            {
                var f = Guid.NewGuid().ToString("N");
                var fdir = Path.Combine(i == 0 || i >= (int)WellKnownFolderTypes.SearchFolders ? dir : ipm, f);
                Directory.CreateDirectory(fdir);
                Bag.Save(Path.Combine(fdir, "folder.props"), new Dictionary<string, object> { [K(0x3001001F)] = Names[i], [K(0x3613001F)] = Classes[i], [K(0x30070040)] = DateTime.UtcNow });
                if (i == 0) ipm = fdir;
                p["wk." + i] = f;
            }
            Bag.Save(Path.Combine(dir, "store.props"), p);
            File.AppendAllLines(Disk.Index, new[] { string.Join("\t", g.ToString("N"), server, legacyExchangeDN, mailboxGuid.ToString(), smtp ?? "", displayName ?? "", serverAddress ?? "") });
            return dir;
        }

        public Session Session { get; }
        internal override void Changed() => Bag.Save(Path.Combine(Dir, "store.props"), P);
        public override EntryID EntryID => MailboxStoreEntryID.Make(G, entry[1], entry[2]);
        public ByteArrayWrapper RecordKey => new ByteArrayWrapper(G.ToByteArray());
        public string DisplayName => StringProp[0x3001001F];
        public string MailboxOwnerName => (string)P["owner"];
        public AddressBookEntryID MailboxOwnerEntryID => AddressBookEntryID.Make(entry[2]);
        public string ConnectedServerName => entry[1];
        public Version ServerVersion => new Version(15, 1);
        public bool OutOfOffice { get => BooleanProp[0x661D000B]; set => BooleanProp[0x661D000B] = value; }
        public long StoreSize => new DirectoryInfo(Dir).GetFiles("*.*", SearchOption.AllDirectories).Where(f => f.Extension == ".msg" || f.Extension == ".fai").Sum(f => f.Length);
        public long StoreSizeEx => StoreSize;
        public int ContentCount => Directory.GetFiles(Dir, "*.msg", SearchOption.AllDirectories).Length;

        internal string FolderDir(Guid g) => g == G ? Dir : Directory.GetDirectories(Dir, g.ToString("N"), SearchOption.AllDirectories).FirstOrDefault();
        public EntryID GetWellknownFolderID(WellKnownFolderTypes t) => EntryID.Obj(G, Guid.Parse((string)P["wk." + (int)t]));
        public Folder WellKnownFolder(WellKnownFolderTypes t, StoreOpenEntryFlags flags = 0) => FolderFromID(GetWellknownFolderID(t));
        public Folder WellKnonwFolder(WellKnownFolderTypes t, StoreOpenEntryFlags flags = 0) => WellKnownFolder(t);
        public Folder GetIPMSubtreeFolder(StoreOpenEntryFlags flags = 0) => WellKnownFolder(WellKnownFolderTypes.ipm_subtree);
        public Folder GetInboxFolder(StoreOpenEntryFlags flags = 0) => WellKnownFolder(WellKnownFolderTypes.inbox);
        public Folder GetCalendarFolder(StoreOpenEntryFlags flags = 0) => WellKnownFolder(WellKnownFolderTypes.calendar);
        public Folder GetNonIPMSubTreeFolder(StoreOpenEntryFlags flags = 0) => new Folder(this, Dir);
        public Folder FolderFromID(EntryID id, StoreOpenEntryFlags flags = 0)
        {
            var d = id == null || id.Length < 36 ? null : FolderDir(id.ObjectGuid);
            return d != null ? new Folder(this, d) : throw MapiException.NotFound("Folder " + id);
        }
        public Message ItemFromID(EntryID id, StoreOpenEntryFlags flags = 0)
        {
            var f = id == null || id.Length < 36 ? null : Directory.GetFiles(Dir, id.ObjectGuid.ToString("N") + ".*", SearchOption.AllDirectories).FirstOrDefault();
            return f != null ? new Message(new Folder(this, Path.GetDirectoryName(f)), f) : throw MapiException.NotFound("Item " + id);
        }
        // Path of display names below the IPM subtree, e.g. "Inbox\rProjects".
        public Folder FolderFromPath(string path, string separator, SessionOpenEntryFlags flags, bool x)
        {
            var f = GetIPMSubtreeFolder();
            foreach (var name in path.Split(new[] { separator }, StringSplitOptions.RemoveEmptyEntries))
                f = f.Subfolders.FirstOrDefault(c => string.Equals(c.DisplayName, name, StringComparison.OrdinalIgnoreCase)) ?? throw MapiException.NotFound("Folder " + path);
            return f;
        }
        public AdviseSink BeginNotification(bool threaded, AdviseFlags events, object context) => new AdviseSink(this);
        public void EndNotification(AdviseSink sink) => sink.Ended = DateTime.UtcNow;
    }

    // Reports as NewMail the messages written into the store while the sink is active.
    public class AdviseSink
    {
        readonly Store s; readonly DateTime start = DateTime.UtcNow; internal DateTime Ended = DateTime.MaxValue;
        internal AdviseSink(Store s) { this.s = s; }
        public IEnumerable<NOTIFICATION> Notifications => new DirectoryInfo(s.Dir).GetFiles("*.msg", SearchOption.AllDirectories)
            .Where(f => f.CreationTimeUtc >= start && f.CreationTimeUtc <= Ended)
            .Select(f => new NOTIFICATION { EventType = AdviseFlags.NewMail, AsNewMail = new NEWMAIL_NOTIFICATION { EntryID = EntryID.Obj(s.G, Guid.Parse(Path.GetFileNameWithoutExtension(f.Name))), ParentID = EntryID.Obj(s.G, Guid.Parse(f.Directory.Name)) } }).ToList();
    }

    public class SearchFolderCriteria
    {
        public SearchStateFlags SearchState { get; set; }
        public SetSearchCriteriaFlags SearchFlags { get; set; }
        public EntryID[] Containers { get; set; }
    }

    public delegate void TableRowCallback(TableRow row, object tag, ref bool cancel);

    public class Folder : MapiProps
    {
        internal readonly Store S; internal readonly string Dir;
        internal Folder(Store s, string dir) { S = s; Dir = dir; P = Bag.Load(Path.Combine(dir, "folder.props")); }
        internal Guid G => Dir == S.Dir ? S.G : Guid.Parse(Path.GetFileName(Dir));
        internal override void Changed() => Bag.Save(Path.Combine(Dir, "folder.props"), P);
        public override EntryID EntryID => EntryID.Obj(S.G, G);
        public EntryID ParentEntryID => Dir == S.Dir ? EntryID : EntryID.Obj(S.G, new Folder(S, Path.GetDirectoryName(Dir)).G);
        public string DisplayName => StringProp[0x3001001F];
        public string ContainerClass => StringProp[0x3613001F];
        public DateTime CreationTime => (DateTime)(Get(0x30070040) ?? DateTime.MinValue);
        string Wk => S.P.Where(kv => kv.Key.StartsWith("wk.") && (string)kv.Value == G.ToString("N")).Select(kv => kv.Key.Substring(3)).FirstOrDefault();
        public bool IsWellKnownFolder => Wk != null;
        public Store.WellKnownFolderTypes WellKnownType => (Store.WellKnownFolderTypes)int.Parse(Wk);

        IEnumerable<Folder> Chain() { for (var f = this; f.Dir != S.Dir && f.Wk != "0"; f = new Folder(S, Path.GetDirectoryName(f.Dir))) yield return f; }
        public string FullPath(string separator, int x, bool y) => string.Join(separator, Chain().Reverse().Select(f => f.DisplayName));
        public string Pathname(string separator) => FullPath(separator, 0, true);
        public string FolderPathName => Pathname("\\");

        public IEnumerable<Folder> Subfolders => Directory.GetDirectories(Dir).Select(d => new Folder(S, d)).OrderBy(f => f.DisplayName).ToList();
        public IEnumerable<Folder> IterateSubfolders(bool recursive, params Tags[] columns) => Subfolders.SelectMany(f => new[] { f }.Concat(recursive ? f.IterateSubfolders(true) : new Folder[0]));
        public List<KeyValuePair<string, EntryID>> ChildFolderList => Subfolders.Select(f => new KeyValuePair<string, EntryID>(f.DisplayName, f.EntryID)).ToList();
        public int ImmediateSubfolderCount => Directory.GetDirectories(Dir).Length;
        public int ExpandedSubfolderCount => Directory.GetDirectories(Dir, "*", SearchOption.AllDirectories).Length;
        public int ContentCount(bool associated = false) => Directory.GetFiles(Dir, associated ? "*.fai" : "*.msg").Length;
        public int ExpandedContentCount => Directory.GetFiles(Dir, "*.msg", SearchOption.AllDirectories).Length;
        public long Size => new DirectoryInfo(Dir).GetFiles().Where(f => f.Name != "folder.props").Sum(f => f.Length);
        public long SubtreeSize => new DirectoryInfo(Dir).GetFiles("*.*", SearchOption.AllDirectories).Where(f => f.Name != "folder.props").Sum(f => f.Length);

        public Folder NewFolder(string name, CreateFolderFlags flags, string containerClass, string comment = null, bool x = false)
        {
            var old = Subfolders.FirstOrDefault(f => string.Equals(f.DisplayName, name, StringComparison.OrdinalIgnoreCase));
            if (old != null) return (flags & CreateFolderFlags.OpenIfExists) != 0 ? old : throw new MapiException("Folder exists: " + name, Enums.Mapi_Error.MAPI_E_COLLISION);
            var d = Path.Combine(Dir, Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(d);
            Bag.Save(Path.Combine(d, "folder.props"), new Dictionary<string, object> { [K(0x3001001F)] = name, [K(0x3613001F)] = containerClass ?? "", [K(0x30070040)] = DateTime.UtcNow });
            return new Folder(S, d);
        }
        public Folder NewSearchFolder(string name, CreateFolderFlags flags, string containerClass, string comment) => NewFolder(name, flags, containerClass, comment);
        public SearchFolderCriteria GetSearchCriteria() => new SearchFolderCriteria { SearchFlags = (SetSearchCriteriaFlags)(uint)(Get(0x7FFE0003) as int? ?? 0), Containers = ((byte[][])Get(0x7FFF1102) ?? new byte[0][]).Select(EntryID.FromBytes).ToArray() };
        public bool SetSearchCriteria(SearchFolderCriteria c) { Set(0x7FFE0003, (int)c.SearchFlags); Set(0x7FFF1102, c.Containers.Select(e => e.ToByteArray()).ToArray()); return true; }
        public void DeleteFolder(EntryID id, DeleteFolderFlags flags = 0)
        {
            var d = S.FolderDir(id.ObjectGuid) ?? throw MapiException.NotFound("Folder " + id);
            if ((flags & DeleteFolderFlags.DeleteSubFolders) == 0 && Directory.GetDirectories(d).Any()) throw new MapiException("Folder has subfolders", Enums.Mapi_Error.MAPI_E_HAS_FOLDERS);
            if ((flags & DeleteFolderFlags.DeleteMessages) == 0 && Directory.GetFiles(d, "*.msg").Any()) throw new MapiException("Folder has messages", Enums.Mapi_Error.MAPI_E_HAS_MESSAGES);
            Directory.Delete(d, true);
        }

        public Message NewItem() => new Message(this, Path.Combine(Dir, Guid.NewGuid().ToString("N") + ".msg"));
        public Message NewItem(CreateMessageFlags flags, PR_MESSAGE_FLAGS messageFlags, string messageClass, string x = "")
        {
            var m = new Message(this, Path.Combine(Dir, Guid.NewGuid().ToString("N") + ((flags & CreateMessageFlags.Associated) != 0 ? ".fai" : ".msg")));
            m.MessageClass = messageClass;
            m.Set(0x0E070003, (int)messageFlags);
            return m;
        }
        public Message ItemFromID(EntryID id, ContainerOpenEntryFlags flags = 0) => S.ItemFromID(id);
        public void DeleteItem(EntryID id) => File.Delete(S.ItemFromID(id).File);
        public void DeleteItem(EntryID id, DeleteMsgFlags flags, IntPtr progress) => DeleteItem(id);
        // Copies (flag 1: moves) a message into another folder, possibly of another store; returns the new entry ID.
        public EntryID CopyItems(EntryID id, Folder target, int flags = 0, object progress = null)
        {
            using (var m = S.ItemFromID(id))
            using (var c = m.CopyToFolder(target, false))
            {
                if ((flags & 1) != 0) File.Delete(m.File);
                return c.EntryID;
            }
        }
        public List<KeyValuePair<EntryID, EntryID>> CopyItemsWithVerification(EntryID[] ids, Folder target, bool x) => ids.Select(i => new KeyValuePair<EntryID, EntryID>(i, CopyItems(i, target))).ToList();

        IEnumerable<MessageRow> Rows(string pattern) => Directory.GetFiles(Dir, pattern).OrderBy(File.GetCreationTimeUtc).Select(f => new MessageRow(new Message(this, f))).ToList();
        public IEnumerable<MessageRow> IterateContents(params Tags[] columns) => Rows("*.msg");
        public IEnumerable<MessageRow> IterateAssociatedContents(params Tags[] columns) => Rows("*.fai");
        // Query "<tag name> -eq <value>", e.g. "pr_message_class -eq IPM.Note".
        public IEnumerable<MessageRow> SearchAssociated(string query, bool x, Tags[] columns)
        {
            var q = query.Split(new[] { " -eq " }, 2, StringSplitOptions.None);
            var tag = (uint)(Tags)Enum.Parse(typeof(Tags), q[0].Trim(), true);
            return Rows("*.fai").Where(r => string.Equals(r.TextProp[tag], q[1].Trim(), StringComparison.OrdinalIgnoreCase)).ToList();
        }
        void Process(string pattern, TableRowCallback cb)
        {
            bool cancel = false;
            foreach (var r in Rows(pattern)) { cb(r, null, ref cancel); if (cancel) break; }
        }
        public void ProcessContents(TableRowCallback cb, int batch, Tags[] columns) => Process("*.msg", cb);
        public void ProcessAssociatedContents(TableRowCallback cb, int batch, Tags[] columns) => Process("*.fai", cb);

        // One "acl:<member X500><TAB>i<TAB><rights>" line per permission.
        public IEnumerable<AccessControlEntry> IteratePermissions() => P.Where(kv => kv.Key.StartsWith("acl:")).Select(kv => new AccessControlEntry(kv.Key.Substring(4), 0, (FolderRights)(uint)(int)kv.Value)).ToList();
        public void SetPermissions(params AccessControlEntry[] entries) { foreach (var e in entries) P["acl:" + e.X500] = (int)e.Rights; Changed(); }
        List<Rule> RuleList => (List<Rule>)Get(0x3FE10102) ?? new List<Rule>();
        public IEnumerable<Rule> IterateRules() => RuleList;
        public void SaveRules(Rule[] rules)
        {
            var list = RuleList;
            foreach (var r in rules)
            {
                if (r.RuleUpdateOperation == RuleUpdateOperation.UnmodifiedRule) continue;
                if (r.RuleUpdateOperation != RuleUpdateOperation.CreateNewRule) list.RemoveAll(o => o.ID == r.ID);
                if (r.RuleUpdateOperation == RuleUpdateOperation.DeleteRule) continue;
                if (r.RuleUpdateOperation == RuleUpdateOperation.CreateNewRule) r.ID = list.Select(o => o.ID ?? 0).DefaultIfEmpty(0).Max() + 1;
                list.Add(r);
            }
            Set(0x3FE10102, list);
        }
    }

    public static class MapiGuids
    {
        public static class Guids { public static readonly Guid PropSet_Address = new Guid("00062004-0000-0000-C000-000000000046"); }
    }

    public class Attachment : MapiProps
    {
        public string FileName { get => StringProp[0x3707001F]; set => StringProp[0x3707001F] = value; }
        public byte[] Data { get => BinaryProp[0x37010102]; set => BinaryProp[0x37010102] = value; }
    }

    // File: message properties, then one "[attachment]" section per attachment.
    public class Message : MapiProps
    {
        internal readonly Folder F; internal readonly string File;
        internal Message(Folder f, string file)
        {
            F = f; File = file;
            var s = Bag.Read(file);
            P = s[0].Value;
            Attachments = s.Skip(1).Select(a => new Attachment { P = a.Value }).ToList();
        }
        public List<Attachment> Attachments { get; }
        public Attachment AddAttachment(string fileName, byte[] data) { var a = new Attachment { FileName = fileName, Data = data }; Attachments.Add(a); return a; }
        public override EntryID EntryID => EntryID.Obj(F.S.G, Guid.Parse(Path.GetFileNameWithoutExtension(File)));
        public string MessageClass { get => StringProp[0x001A001F]; set => StringProp[0x001A001F] = value; }
        public string Subject { get => StringProp[0x0037001F]; set => StringProp[0x0037001F] = value; }
        public string Body { get => StringProp[0x1000001F]; set => StringProp[0x1000001F] = value; }
        public string HTML => Get(0x10130102) is byte[] b ? System.Text.Encoding.UTF8.GetString(b) : null;
        public int MessageSize => (int)(System.IO.File.Exists(File) ? new FileInfo(File).Length : 0);
        public DateTime LastModificationTime => (DateTime)(Get(0x30080040) ?? DateTime.MinValue);
        IEnumerable<KeyValuePair<string, Dictionary<string, object>>> Sections => new[] { new KeyValuePair<string, Dictionary<string, object>>("", P) }.Concat(Attachments.Select(a => new KeyValuePair<string, Dictionary<string, object>>("attachment", a.P)));
        public override void SaveChanges(bool KeepOpen = false)
        {
            if (Get(0x30070040) == null) P[K(0x30070040)] = DateTime.UtcNow;
            P[K(0x30080040)] = DateTime.UtcNow;
            Bag.Write(File, Sections);
        }
        public Message CopyToFolder(Folder target, bool x)
        {
            var f = Path.Combine(target.Dir, Guid.NewGuid().ToString("N") + Path.GetExtension(File));
            Bag.Write(f, Sections);
            return new Message(target, f);
        }
        public void ToMsgFile(string directory, string fileName) { Directory.CreateDirectory(directory); Bag.Write(Path.Combine(directory, fileName), Sections); }
        // Named properties get IDs from 0x8000 up, kept per store.
        public PropTag GetIDFromName(Guid propSet, int id, Enums.PROP_TYPE type, bool create)
        {
            var key = "named." + propSet.ToString("N") + "." + id.ToString("X");
            if (!F.S.P.ContainsKey(key)) { F.S.P[key] = 0x8000 + F.S.P.Keys.Count(k => k.StartsWith("named.")); F.S.Changed(); }
            return new PropTag(((uint)(int)F.S.P[key] << 16) | (uint)type);
        }
    }
}
