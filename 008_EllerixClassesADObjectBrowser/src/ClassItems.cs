// ClassItems: what callers set on the account picker before showing it (root, types, filters) and read after (selections).
using System;
using System.Collections.Generic;
using System.Data;
using System.DirectoryServices;
using System.Linq;
using Infragistics.Win.UltraWinDataSource;
using Infragistics.Win.UltraWinGrid;
using LDAP = Ellerix.CommonClasses.LDAP;

namespace Ellerix.Classes.ADObjectBrowser
{
    public partial class frmAccountPicker
    {
        /// <summary>
        /// Every property and SetRoot goes straight to the owning form's grid, tree, type dialog
        /// and root entry, so an instance works only through the form it was given.
        /// </summary>
        public class ClassItems
        {
            readonly frmAccountPicker f;
            public ClassItems(frmAccountPicker form) { f = form; }

            public string AdditionalFilter { get; set; } = "";
            public string[] ExcludedDNs { get; set; }
            public bool AllowMultiSelect { get => f.gridMain.MultiSelect; set => f.gridMain.MultiSelect = value; }
            /// <summary>
            /// Reads through the type dialog, whose getter ORs the enabled types into the available
            /// ones, so a type can be read back as available without ever being set here.
            /// </summary>
            public frmObjectTypes.DefaultType AvailableObjectTypes { get => f._types.AvailableObjectTypes; set => f._types.AvailableObjectTypes = value; }
            public frmObjectTypes.DefaultType EnabledObjectTypes { get => f._types.EnabledObjectTypes; set => f._types.EnabledObjectTypes = value; }
            public DirectoryEntry RootEntry => f._dse;
            public bool DirectoryIs55 => f.AdTree.DirectoryIs55;
            public string DirectoryServer => f._dse == null ? "" : f._dse.Path.Split('/')[2];
            public int SelectedCount => f.gridMain.Selected.Rows.Count;

            public void SetRoot(DirectoryEntry root, string ContainerFilter) => SetRoot(root, ContainerFilter, false);

            public void SetRoot(string Server, string Username, string Domain, string Password, string ContainerFilter = "", bool Is55 = false)
            {
                Exception bindError = null;
                // GetAdObject reports a failed bind by returning null and filling bindError; the
                // ?? throw raises that captured exception instead of passing null on to the tree.
                SetRoot(LDAP.Common.GetAdObject("LDAP://" + Server, Domain, Username, Password, Is55, false, ref bindError) ?? throw bindError, ContainerFilter, Is55);
            }

            /// <summary>
            /// The root entry, the one-level match-all searcher and the tree change together here,
            /// so the grid search and the tree always start from the same entry. The public
            /// two-argument overload always passes Is55 as false.
            /// </summary>
            void SetRoot(DirectoryEntry root, string ContainerFilter, bool Is55)
            {
                f._dse = root;
                f._dss = CreateDirectorySearcher(root, SearchScope.OneLevel, "(objectClass=*)");
                f.AdTree.SetRoot(root, ContainerFilter, Is55);
            }

            /// <summary>
            /// With no names given, values come from collectedPropMap, which the grid load filled
            /// for CollectedProps. With names given, each selected DN is bound again and only those
            /// attributes are loaded.
            /// </summary>
            public UltraDataSource SelectedRows(params string[] props)
            {
                bool collected = props == null || props.Length == 0;
                var names = collected ? f.CollectedProps : props.ToList();
                var ds = new UltraDataSource();
                foreach (string p in names) ds.Band.Columns.Add(p, typeof(object));
                foreach (UltraGridRow r in f.gridMain.Selected.Rows)
                {
                    // The grid's distinguishedName cell is the key for both paths. A DN missing
                    // from collectedPropMap makes the indexer throw.
                    string dn = (string)r.Cells["distinguishedName"].Value;
                    var row = ds.Rows.Add();
                    if (collected)
                        foreach (string p in names) row[p] = f.collectedPropMap[dn][p];
                    else
                        using (var de = CloneDirEntry(f._dse, dn))
                        {
                            // RefreshCache with the list fetches only the requested attributes
                            // into the entry's cache before they are read.
                            de.RefreshCache(props);
                            foreach (string p in names) row[p] = de.Properties[p].Value;
                        }
                }
                return ds;
            }

            /// <summary>
            /// Builds a one-column table by running the params overload with a single name, so
            /// every selected DN is bound again rather than read from the cache.
            /// </summary>
            public DataTable SelectedRows(string prop)
            {
                var t = new DataTable();
                t.Columns.Add(prop, typeof(object));
                foreach (UltraDataRow r in SelectedRows(new[] { prop }).Rows) t.Rows.Add(r[prop]);
                return t;
            }
        }
    }
}
