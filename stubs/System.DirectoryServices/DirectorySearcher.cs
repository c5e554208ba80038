// Stand-in for System.DirectoryServices.DirectorySearcher and its results: LDAP searches on the slapd stand-in directory, values typed by its schema.
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using System.Text.RegularExpressions;
using Novell.Directory.Ldap;

namespace System.DirectoryServices
{
    public class DirectorySearcher : Component
    {
        public DirectorySearcher() { }
        public DirectorySearcher(DirectoryEntry searchRoot) { SearchRoot = searchRoot; }
        public DirectorySearcher(DirectoryEntry searchRoot, string filter) : this(searchRoot) { Filter = filter; }
        public DirectorySearcher(DirectoryEntry searchRoot, string filter, string[] propertiesToLoad, SearchScope scope) : this(searchRoot, filter)
        {
            PropertiesToLoad.AddRange(propertiesToLoad);
            SearchScope = scope;
        }

        public DirectoryEntry SearchRoot { get; set; }
        public string Filter { get; set; } = "(objectClass=*)";
        public StringCollection PropertiesToLoad { get; } = new StringCollection();
        public SearchScope SearchScope { get; set; } = SearchScope.Subtree;
        /// <summary>
        /// PageSize, the three time limits and CacheResults are stored, but Run never reads them,
        /// whereas the real searcher uses them to page and bound the search.
        /// </summary>
        public int PageSize { get; set; }
        public ReferralChasingOption ReferralChasing { get; set; } = ReferralChasingOption.External;
        public TimeSpan ServerTimeLimit { get; set; }
        public TimeSpan ClientTimeout { get; set; }
        public TimeSpan ServerPageTimeLimit { get; set; }
        public bool CacheResults { get; set; } = true;

        public SearchResult FindOne() => Run(1).FirstOrDefault();
        public SearchResultCollection FindAll() => new SearchResultCollection(Run(0));

        List<SearchResult> Run(int max)
        {
            var root = SearchRoot ?? new DirectoryEntry();
            var p = root.Ads;
            var c = root.Conn;
            string filter = (Filter ?? "").Trim();
            filter = filter.Length == 0 ? "(objectClass=*)" : filter.StartsWith("(") ? filter : "(" + filter + ")";
            filter = Regex.Replace(filter, @"\(!([^()]+)\)", "(!($1))");
            var names = PropertiesToLoad.Cast<string>().Where(n => !n.Equals("adspath", StringComparison.OrdinalIgnoreCase)).ToArray();
            string[] attrs = PropertiesToLoad.Count == 0 ? new[] { "*" } : names.Length == 0 ? new[] { "1.1" } : names;
            string dn = root.Dn;
            // A GC root (no DN) searches every naming context, as the forest-wide catalog does.
            var bases = dn.Length == 0 && SearchScope != SearchScope.Base
                ? LdapLink.Try(() => c.Read("", new[] { "namingContexts" })).getAttribute("namingContexts").StringValueArray
                : new[] { dn };
            var results = new List<SearchResult>();
            foreach (string b in bases)
                foreach (LdapEntry e in LdapLink.All(LdapLink.Search(c, b, (int)SearchScope, filter, attrs, max)))
                {
                    if (max > 0 && results.Count >= max) break;
                    var props = new ResultPropertyCollection();
                    foreach (LdapAttribute a in e.getAttributeSet())
                        props.map[a.Name.ToLowerInvariant()] = new ResultPropertyValueCollection(a.ByteValueArray.Select(v => LdapLink.FromLdap(v, LdapLink.KindOf(c, p, a.Name))));
                    if (!props.map.ContainsKey("distinguishedname") && (attrs[0] == "*" || names.Contains("distinguishedName", StringComparer.OrdinalIgnoreCase)))
                        props.map["distinguishedname"] = new ResultPropertyValueCollection(new object[] { LdapLink.Pretty(e.DN) });
                    string path = p.For(LdapLink.Pretty(e.DN));
                    props.map["adspath"] = new ResultPropertyValueCollection(new object[] { path });
                    results.Add(new SearchResult(root, path, props));
                }
            return results;
        }
    }

    public class SearchResult
    {
        readonly DirectoryEntry root;

        internal SearchResult(DirectoryEntry root, string path, ResultPropertyCollection properties)
        {
            this.root = root;
            Path = path;
            Properties = properties;
        }

        public string Path { get; }
        public ResultPropertyCollection Properties { get; }
        public DirectoryEntry GetDirectoryEntry() => root.Sibling(Path);
    }

    public class SearchResultCollection : IEnumerable, IDisposable
    {
        readonly List<SearchResult> items;
        internal SearchResultCollection(List<SearchResult> items) { this.items = items; }

        public int Count => items.Count;
        public SearchResult this[int index] => items[index];
        public IEnumerator GetEnumerator() => items.GetEnumerator();
        /// <summary>
        /// Dispose does nothing here, while the real collection frees the search handle it holds.
        /// </summary>
        public void Dispose() { }
    }

    public class ResultPropertyCollection
    {
        internal readonly Dictionary<string, ResultPropertyValueCollection> map = new Dictionary<string, ResultPropertyValueCollection>(StringComparer.OrdinalIgnoreCase);

        public ResultPropertyValueCollection this[string name] => map.TryGetValue(name, out var v) ? v : new ResultPropertyValueCollection(new object[0]);
        public bool Contains(string propertyName) => map.ContainsKey(propertyName);
        public ICollection PropertyNames => map.Keys;
        public int Count => map.Count;
    }

    public class ResultPropertyValueCollection : ReadOnlyCollectionBase
    {
        internal ResultPropertyValueCollection(IEnumerable<object> values) { InnerList.AddRange(values.ToArray()); }

        public object this[int index] => InnerList[index];
        public void CopyTo(object[] values, int index) => InnerList.CopyTo(values, index);
    }

    public enum SearchScope { Base = 0, OneLevel = 1, Subtree = 2 }

    /// <summary>
    /// Only External is defined, and this stub's searches never follow referrals whatever the
    /// setting; the real enum also has None, Subordinate and All.
    /// </summary>
    public enum ReferralChasingOption { External = 64 }
}
