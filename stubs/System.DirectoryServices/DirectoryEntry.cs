// Stand-in for System.DirectoryServices.DirectoryEntry and its property cache, reading and writing the slapd stand-in directory over LDAP.
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using Novell.Directory.Ldap;

namespace System.DirectoryServices
{
    public class DirectoryEntry : Component
    {
        string path = "", resolvedDn, newClass;
        NetworkCredential credentials;
        PropertyCollection properties;
        ActiveDirectorySecurity security;
        byte[] securityLoaded;
        DirectoryEntryConfiguration options;
        internal StringCollection schemaFilter;

        public DirectoryEntry() { }
        public DirectoryEntry(string path) { Path = path; }
        public DirectoryEntry(string path, string username, string password) : this(path, username, password, AuthenticationTypes.Secure) { }
        public DirectoryEntry(string path, string username, string password, AuthenticationTypes authenticationType)
        {
            Path = path;
            credentials = new NetworkCredential(username, password);
            AuthenticationType = authenticationType;
        }

        public string Path { get => path; set { path = value ?? ""; resolvedDn = null; properties = null; security = null; } }
        public string Username { get => credentials?.UserName; set => credentials = new NetworkCredential(value, credentials?.Password); }
        public string Password { set => credentials = new NetworkCredential(credentials?.UserName, value); }
        string GetPassword() => credentials?.Password;
        public AuthenticationTypes AuthenticationType { get; set; } = AuthenticationTypes.Secure;
        public bool UsePropertyCache { get; set; } = true;
        public DirectoryEntryConfiguration Options => options ?? (options = new DirectoryEntryConfiguration());

        internal AdsPath Ads => AdsPath.Parse(path);
        internal LdapConnection Conn => LdapLink.Connect(Ads, credentials);
        internal bool IsNew => newClass != null;
        internal DirectoryEntry Sibling(string newPath) => new DirectoryEntry { path = newPath, credentials = credentials, AuthenticationType = AuthenticationType };

        // "" for RootDSE and a GC root; the default naming context for LDAP://server.
        internal string Dn
        {
            get
            {
                if (resolvedDn != null) return resolvedDn;
                var p = Ads;
                if (p.IsRootDse || p.Dn.Length > 0 || p.Scheme == "GC") return resolvedDn = p.IsRootDse ? "" : p.Dn;
                var c = Conn;
                return resolvedDn = LdapLink.Try(() => c.Read("", new[] { "defaultNamingContext" })).getAttribute("defaultNamingContext")?.StringValue ?? "";
            }
        }

        public PropertyCollection Properties => properties ?? (properties = new PropertyCollection(this));

        internal void Load(string[] names)
        {
            var c = Conn;
            var p = Ads;
            string dn = Dn;
            string[] request = names == null ? (dn.Length == 0 ? new[] { "*", "+" } : new[] { "*" }) : names.Select(n => n.Split(';')[0]).ToArray();
            LdapEntry e = LdapLink.Try(() => c.Read(dn, request));
            var map = Properties.map;
            if (names == null)
            {
                map.Clear();
                foreach (LdapAttribute a in e.getAttributeSet()) map[a.Name] = new PropertyValueCollection(a.Name);
                Properties.loaded = true;
            }
            foreach (string name in names ?? map.Keys.ToArray())
            {
                string attr = name.Split(';')[0];
                var range = Regex.Match(name, @";range=(\d+)-(\d+|\*)", RegexOptions.IgnoreCase);
                IEnumerable<object> values = (e.getAttribute(attr)?.ByteValueArray ?? new sbyte[0][]).Select(v => LdapLink.FromLdap(v, LdapLink.KindOf(c, p, attr)));
                if (range.Success)
                    values = values.Skip(int.Parse(range.Groups[1].Value)).Take(range.Groups[2].Value == "*" ? int.MaxValue : int.Parse(range.Groups[2].Value) - int.Parse(range.Groups[1].Value) + 1);
                if (map.TryGetValue(attr, out var held)) held.Reload(values.ToArray()); // as ADSI's, a collection the caller holds stays live
                else map[attr] = new PropertyValueCollection(attr, values.ToArray());
            }
            if (dn.Length > 0 && !(map.TryGetValue("distinguishedName", out var dnv) && dnv.Count > 0) && (names == null || request.Contains("distinguishedName", StringComparer.OrdinalIgnoreCase)))
                map["distinguishedName"] = new PropertyValueCollection("distinguishedName", new object[] { LdapLink.Pretty(e.DN) });
        }

        public void RefreshCache()
        {
            Load(null);
        }

        public void RefreshCache(string[] propertyNames)
        {
            Load(propertyNames);
        }

        public void CommitChanges()
        {
            var c = Conn;
            var p = Ads;
            string dn = Dn;
            var changed = properties?.map.Values.Where(v => v.changed).ToList() ?? new List<PropertyValueCollection>();
            byte[] sd = security?.GetSecurityDescriptorBinaryForm();
            if (IsNew)
            {
                var attrs = new Dictionary<string, object[]>(StringComparer.OrdinalIgnoreCase);
                string rdn = Name, value = Regex.Replace(rdn.Substring(rdn.IndexOf('=') + 1), @"\\(.)", "$1");
                attrs["objectClass"] = new object[] { newClass };
                attrs[rdn.Split('=')[0]] = new object[] { value };
                // For classes derived from adTop, this stub fills in distinguishedName, name, a
                // fresh objectGUID and objectCategory itself before the add, whereas against
                // Active Directory the server assigns these on its own.
                if (LdapLink.IsA(c, p, newClass, "adTop"))
                {
                    attrs["distinguishedName"] = new object[] { dn };
                    attrs["name"] = new object[] { value };
                    attrs["objectGUID"] = new object[] { Guid.NewGuid().ToByteArray() };
                    attrs["objectCategory"] = newClass.Equals("user", StringComparison.OrdinalIgnoreCase) ? new object[] { "person", "user" } : new object[] { newClass };
                    if (sd != null) attrs["nTSecurityDescriptor"] = new object[] { sd };
                }
                foreach (var v in changed.Where(v => v.Count > 0)) attrs[v.PropertyName] = v.Cast<object>().ToArray();
                var set = new LdapAttributeSet();
                foreach (var a in attrs) set.Add(Attribute(a.Key, a.Value));
                LdapLink.Try(() => { c.Add(new LdapEntry(dn, set)); return 0; });
                newClass = null;
                properties = null;
                securityLoaded = sd;
                return;
            }
            var mods = changed.Select(v => new LdapModification(LdapModification.REPLACE, Attribute(v.PropertyName, v.Cast<object>()))).ToList();
            if (sd != null && !sd.SequenceEqual(securityLoaded ?? new byte[0]))
                mods.Add(new LdapModification(LdapModification.REPLACE, Attribute("nTSecurityDescriptor", new object[] { sd })));
            if (mods.Count > 0) LdapLink.Try(() => { c.Modify(dn, mods.ToArray()); return 0; });
            securityLoaded = sd;
            if (changed.Count > 0) Load(changed.Select(v => v.PropertyName).ToArray());
        }

        static LdapAttribute Attribute(string name, IEnumerable<object> values)
        {
            var a = new LdapAttribute(name);
            foreach (object v in values) a.addValue(LdapLink.ToLdap(v));
            return a;
        }

        public string Name
        {
            get
            {
                string dn = Dn;
                return dn.Substring(0, dn.Length - LdapLink.Parent(dn).Length).TrimEnd(',');
            }
        }

        public string SchemaClassName => newClass ?? LdapLink.MostSpecific(Conn, Ads, Properties["objectClass"].Cast<object>().ToList());
        public Guid Guid => Properties["objectGUID"].Value is byte[] b ? new Guid(b) : Guid.Empty;
        public string NativeGuid => Properties["objectGUID"].Value is byte[] b ? string.Concat(b.Select(x => x.ToString("x2"))) : null;
        public DirectoryEntry Parent => Sibling(Ads.For(LdapLink.Parent(Dn)));
        public DirectoryEntries Children => new DirectoryEntries(this);
        /// <summary>
        /// NativeObject returns this wrapper itself, whereas the library returns the underlying
        /// ADSI COM object.
        /// </summary>
        public object NativeObject => this;

        internal DirectoryEntry Child(string name, string className)
        {
            var e = Sibling(Ads.For(LdapLink.Pretty(name) + "," + Dn));
            e.newClass = className;
            return e;
        }

        public object Invoke(string methodName, params object[] args)
        {
            // Only setPassword is handled, by replacing userPassword with the first argument; any
            // other method throws NotSupportedException, whereas the library passes any method on
            // to the native ADSI object.
            if (!methodName.Equals("setPassword", StringComparison.OrdinalIgnoreCase)) throw new NotSupportedException(methodName);
            var c = Conn;
            string dn = Dn;
            LdapLink.Try(() => { c.Modify(dn, new LdapModification(LdapModification.REPLACE, Attribute("userPassword", new[] { args[0] }))); return 0; });
            return null;
        }

        public ActiveDirectorySecurity ObjectSecurity
        {
            get
            {
                if (security != null) return security;
                security = new ActiveDirectorySecurity();
                if (!IsNew)
                {
                    // Options.SecurityMasks is not read, so the whole nTSecurityDescriptor
                    // attribute is always loaded, whereas the library uses the mask to choose
                    // which parts of the descriptor to read.
                    RefreshCache(new[] { "nTSecurityDescriptor" });
                    securityLoaded = Properties["nTSecurityDescriptor"].Value as byte[];
                    if (securityLoaded != null) security.SetSecurityDescriptorBinaryForm(securityLoaded);
                }
                return security;
            }
            set => security = value;
        }

        public void Close()
        {
            properties = null;
            security = null;
        }
    }

    public class DirectoryEntries : IEnumerable
    {
        readonly DirectoryEntry parent;
        internal DirectoryEntries(DirectoryEntry parent) { this.parent = parent; }

        public StringCollection SchemaFilter => parent.schemaFilter ?? (parent.schemaFilter = new StringCollection());

        public DirectoryEntry Add(string name, string schemaClassName) => parent.Child(name, schemaClassName);

        public DirectoryEntry Find(string name)
        {
            var e = parent.Child(name, null);
            var c = e.Conn;
            LdapLink.Try(() => c.Read(e.Dn, new[] { "1.1" }));
            return e;
        }

        public void Remove(DirectoryEntry entry)
        {
            var c = parent.Conn;
            LdapLink.Try(() => { c.Delete(entry.Dn); return 0; });
        }

        public IEnumerator GetEnumerator()
        {
            string filter = SchemaFilter.Count == 0 ? "(objectClass=*)" : "(|" + string.Concat(SchemaFilter.Cast<string>().Select(s => "(objectClass=" + LdapLink.Escape(s) + ")")) + ")";
            var p = parent.Ads;
            return LdapLink.All(LdapLink.Search(parent.Conn, parent.Dn, LdapConnection.SCOPE_ONE, filter, new[] { "1.1" })).Select(e => parent.Sibling(p.For(LdapLink.Pretty(e.DN)))).GetEnumerator();
        }
    }

    public class PropertyCollection : IEnumerable
    {
        readonly DirectoryEntry owner;
        internal readonly Dictionary<string, PropertyValueCollection> map = new Dictionary<string, PropertyValueCollection>(StringComparer.OrdinalIgnoreCase);
        internal bool loaded;
        internal PropertyCollection(DirectoryEntry owner) { this.owner = owner; }

        void Ensure(string name)
        {
            if (!loaded && !owner.IsNew && (name == null || !map.ContainsKey(name))) owner.Load(null);
        }

        public PropertyValueCollection this[string propertyName]
        {
            get
            {
                Ensure(propertyName);
                if (!map.TryGetValue(propertyName, out var v)) map[propertyName] = v = new PropertyValueCollection(propertyName);
                return v;
            }
        }

        public bool Contains(string propertyName)
        {
            Ensure(propertyName);
            return map.TryGetValue(propertyName, out var v) && v.Count > 0;
        }

        public IEnumerator GetEnumerator()
        {
            Ensure(null);
            return map.Values.Where(v => v.Count > 0).ToList().GetEnumerator();
        }

        public ICollection PropertyNames
        {
            get
            {
                Ensure(null);
                return map.Where(kv => kv.Value.Count > 0).Select(kv => kv.Key).ToList();
            }
        }
    }

    public class PropertyValueCollection : CollectionBase
    {
        internal bool changed;

        internal PropertyValueCollection(string name, object[] values = null)
        {
            PropertyName = name;
            if (values != null) InnerList.AddRange(values);
        }

        public string PropertyName { get; }
        public object this[int index] { get => List[index]; set => List[index] = value; }

        public object Value
        {
            get => Count == 0 ? null : Count == 1 ? InnerList[0] : InnerList.ToArray();
            set
            {
                Clear();
                if (value is Array a && !(value is byte[])) foreach (object o in a) List.Add(o);
                else if (value != null) List.Add(value);
            }
        }

        internal void Reload(object[] values) { InnerList.Clear(); InnerList.AddRange(values); changed = false; }
        public int Add(object value) => List.Add(value);
        public void AddRange(object[] value) { foreach (object o in value) List.Add(o); }
        public void Remove(object value) => List.Remove(value);
        public bool Contains(object value) => List.Contains(value);
        public void CopyTo(object[] array, int index) => InnerList.CopyTo(array, index);
        protected override void OnClearComplete() => changed = true;
        protected override void OnInsertComplete(int index, object value) => changed = true;
        protected override void OnRemoveComplete(int index, object value) => changed = true;
        protected override void OnSetComplete(int index, object oldValue, object newValue) => changed = true;
    }

    public class DirectoryEntryConfiguration
    {
        public SecurityMasks SecurityMasks { get; set; }
    }

    public class DirectoryServicesCOMException : Runtime.InteropServices.COMException
    {
        internal DirectoryServicesCOMException(string message, int errorCode, int extendedError, string extendedErrorMessage) : base(message, errorCode)
        {
            ExtendedError = extendedError;
            ExtendedErrorMessage = extendedErrorMessage;
        }

        public int ExtendedError { get; }
        public string ExtendedErrorMessage { get; }
    }

    [Flags]
    public enum AuthenticationTypes { None = 0, Secure = 1, Encryption = 2, ReadonlyServer = 4, FastBind = 32, ServerBind = 512 }
}
