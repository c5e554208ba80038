// frmAccountPicker: the dialog's controls, fields, button handlers and search loading that the other two files use.
using System;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Drawing;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;
using Infragistics.Win.UltraWinDataSource;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinProgressBar;
using Microsoft.VisualBasic;
using WindowsEnvironment;

namespace Ellerix.Classes.ADObjectBrowser
{
    public partial class frmAccountPicker
    {
        /// <summary>
        /// ClassItems.SetRoot writes _dse and _dss together, and _theseClassItems is only a second
        /// name for this same field.
        /// </summary>
        public ClassItems _PublicItems;
        ClassItems _theseClassItems { get => _PublicItems; set => _PublicItems = value; }
        DirectorySearcher _dss;
        DirectoryEntry _dse;
        frmObjectTypes _types;
        NetworkCredential _creds;
        /// <summary>
        /// _cancelLoad is cleared at the start of each search load, and only the Stop loading
        /// button sets it again.
        /// </summary>
        bool _initializing, _cancelLoad;
        /// <summary>
        /// Each search result copies these attribute names into a dsCollectedProps row, and
        /// collectedPropMap indexes that row by DN, ignoring case. A DN seen twice keeps only the
        /// later row.
        /// </summary>
        List<string> CollectedProps;
        UltraDataSource dsCollectedProps;
        /// <summary>
        /// Gets the last objectClass value of each loaded row appended to it; nothing here clears
        /// it.
        /// </summary>
        readonly List<string> _loadedObjectTypes = new List<string>();
        readonly Dictionary<string, UltraDataRow> collectedPropMap = new Dictionary<string, UltraDataRow>(StringComparer.OrdinalIgnoreCase);

        KryptonButton _btnConnectAs, _btnCancelSubcontainerLoad, _btnGoUp, _btnLoadListFromClipboard, _btnChangeServer, _btnRefresh, _btnNewOU, btnObjectTypes, btnOK, btnCancel;
        UltraProgressBar _progressSubcontainers;
        KryptonHeaderGroup _grpCaption;
        ButtonSpecHeaderGroup _btnCloseCaption;
        Label _lblCaption, statMain;
        UltraGrid gridMain;
        UltraDataSource dsMain;
        KryptonTextBox txtFilter;
        KryptonCheckBox chkSubcontainers, chkGroupsAsContainers;
        KryptonGroupBox grpTasks;
        ADTree AdTree;

        /// <summary>
        /// Each grid column spec is "key|Caption": the key names the data column and becomes the
        /// layout column's Tag, and the caption becomes its header. A tree selection reloads the
        /// grid only after initialization and once the window handle exists.
        /// </summary>
        private void InitializeComponent()
        {
            KryptonButton Btn(string text) => new KryptonButton { Text = text, AutoSize = true };
            Text = "Directory Object Browser";
            Size = new Size(960, 600);
            StartPosition = FormStartPosition.CenterParent;

            dsMain = new UltraDataSource();
            gridMain = new UltraGrid { Dock = DockStyle.Fill, DataSource = dsMain };
            foreach (var c in new[] { "name|Name", "objectClass|Type", "description|Description", "distinguishedName|Distinguished Name" })
            {
                string key = c.Split('|')[0];
                dsMain.Band.Columns.Add(key, typeof(object));
                gridMain.DisplayLayout.Bands[0].Columns[key].Tag = key;
                gridMain.DisplayLayout.Bands[0].Columns[key].Header.Caption = c.Split('|')[1];
            }
            AdTree = new ADTree { Dock = DockStyle.Left, Width = 260, HideSelection = false };
            AdTree.AfterSelect += (s, e) => { if (!_initializing && IsHandleCreated) LoadContents(); };

            var pnlTasks = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = true };
            grpTasks = new KryptonGroupBox { Dock = DockStyle.Top, Height = 96, Text = "Tasks" };
            grpTasks.Panel.Controls.Add(pnlTasks);
            btnConnectAs = Btn("Connect As...");
            btnChangeServer = Btn("Change Server...");
            btnGoUp = Btn("Up");
            btnRefresh = Btn("Refresh");
            btnLoadListFromClipboard = Btn("Load List From Clipboard");
            btnNewOU = Btn("New OU...");
            btnObjectTypes = Btn("Object Types...");
            btnObjectTypes.Click += (s, e) => { if (_types.Choose(this)) LoadContents(); };
            txtFilter = new KryptonTextBox { Width = 220 };
            txtFilter.KeyDown += (s, e) => { if (e.KeyCode == Keys.Enter) { e.SuppressKeyPress = true; LoadContents(); } };
            chkSubcontainers = new KryptonCheckBox { Text = "Include subcontainers" };
            chkGroupsAsContainers = new KryptonCheckBox { Text = "Groups as containers" };
            pnlTasks.Controls.AddRange(new Control[] { btnGoUp, btnRefresh, btnObjectTypes, btnNewOU, btnConnectAs, btnChangeServer, btnLoadListFromClipboard,
                new Label { Text = "LDAP filter:", AutoSize = true, Margin = new Padding(3, 8, 0, 0) }, txtFilter, chkSubcontainers, chkGroupsAsContainers });

            grpCaption = new KryptonHeaderGroup { Dock = DockStyle.Top, Height = 84 };
            grpCaption.ValuesPrimary.Heading = "Directory Object Browser";
            lblCaption = new Label { Dock = DockStyle.Fill, Text = "Pick a container on the left, then select the objects and press OK." };
            grpCaption.Panel.Controls.Add(lblCaption);
            btnCloseCaption = new ButtonSpecHeaderGroup { Type = PaletteButtonSpecStyle.FormClose, Text = "X" };
            grpCaption.ButtonSpecs.Add(btnCloseCaption);

            var pnlButtons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
            btnCancel = Btn("Cancel");
            btnCancel.DialogResult = DialogResult.Cancel;
            btnOK = Btn("OK");
            btnOK.DialogResult = DialogResult.OK;
            btnCancelSubcontainerLoad = Btn("Stop loading");
            btnCancelSubcontainerLoad.Visible = false;
            progressSubcontainers = new UltraProgressBar { Width = 240, Visible = false };
            pnlButtons.Controls.AddRange(new Control[] { btnCancel, btnOK, btnCancelSubcontainerLoad, progressSubcontainers });
            statMain = new Label { Dock = DockStyle.Bottom, Height = 22 };
            AcceptButton = btnOK;
            CancelButton = btnCancel;

            Controls.AddRange(new Control[] { gridMain, new Splitter { Dock = DockStyle.Left }, AdTree, pnlButtons, statMain, grpTasks, grpCaption });
        }

        private void frmAccountPicker_Load(object sender, EventArgs e) => gridMain.MultiSelect = _PublicItems.AllowMultiSelect;

        /// <summary>
        /// The grid loads on first show only when the tree already has a selected entry.
        /// </summary>
        private void frmAccountPicker_Shown(object sender, EventArgs e)
        {
            if (AdTree.SelectedEntry != null) LoadContents();
        }

        /// <summary>
        /// Only a subtree-scope search disables the grid and task box and shows the progress bar
        /// and Stop button. A null ExcludedDNs becomes an empty set, and exclusion compares DNs
        /// ignoring case.
        /// </summary>
        private void LoadContentsFromSearch()
        {
            _cancelLoad = false;
            bool subtree = _dss.SearchScope == SearchScope.Subtree;
            if (subtree)
            {
                gridMain.Enabled = false;
                grpTasks.Enabled = false;
                progressSubcontainers.Value = 0;
                progressSubcontainers.Show();
                btnCancelSubcontainerLoad.Show();
            }
            var excluded = new HashSet<string>(_PublicItems.ExcludedDNs ?? new string[0], StringComparer.OrdinalIgnoreCase);
            using (var results = _dss.FindAll())
            {
                // Math.Max keeps the progress maximum at least 1 when the search finds nothing.
                progressSubcontainers.Maximum = Math.Max(1, results.Count);
                foreach (SearchResult r in results)
                {
                    // DoEvents runs only in subtree mode, so a Stop click can only be seen there.
                    // The flag is checked after the message pump, so the result in hand is dropped
                    // on cancel.
                    if (subtree) { progressSubcontainers.IncrementValue(1); Application.DoEvents(); }
                    if (_cancelLoad) break;
                    string dn = (string)ResultValue(r, "distinguishedName");
                    if (dn == null || excluded.Contains(dn)) continue;
                    var row = dsMain.Rows.Add();
                    foreach (UltraDataColumn col in dsMain.Band.Columns)
                        row[col.Key] = col.Key == "objectClass" ? r.Properties["objectClass"].Cast<object>().LastOrDefault() : ResultValue(r, col.Key);
                    var collected = dsCollectedProps.Rows.Add();
                    foreach (string prop in CollectedProps) collected[prop] = ResultValue(r, prop);
                    collectedPropMap[dn] = collected;
                    _loadedObjectTypes.Add((string)row["objectClass"]);
                }
            }
        }

        /// <summary>
        /// No values gives null, one value gives that value, and several give an object array; for
        /// example, two proxy addresses come back as an object[] of length 2.
        /// </summary>
        static object ResultValue(SearchResult r, string prop)
        {
            var values = r.Properties[prop];
            return values.Count == 0 ? null : values.Count == 1 ? values[0] : values.Cast<object>().ToArray();
        }

        private void btnConnectAs_Click(object sender, EventArgs e)
        {
            // Interaction.InputBox returns an empty string on Cancel, so cancelling the user name
            // aborts before any rebind.
            string user = Interaction.InputBox("User name (DOMAIN\\user, user@domain or a DN):", "Connect As", _creds?.UserName ?? "");
            if (user.Length == 0) return;
            _creds = new NetworkCredential(user, Interaction.InputBox("Password:", "Connect As"));
            // Rebinds the current path with the new credential and the old authentication type,
            // then resets the root with an empty container filter and Is55 false.
            _PublicItems.SetRoot(new DirectoryEntry(_dse.Path, _creds.UserName, _creds.Password, _dse.AuthenticationType), "");
        }

        private void btnChangeServer_Click(object sender, EventArgs e)
        {
            string server = Interaction.InputBox("Directory server (name or name:port):", "Change Server", _PublicItems.DirectoryServer);
            if (server.Length == 0) return;
            _PublicItems.SetRoot(CloneDirEntry(_dse, "LDAP://" + server), "");
        }

        private void btnGoUpContainer_Click(object sender, EventArgs e) => AdTree.GoUp();

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            AdTree.RefreshSelected();
            LoadContents();
        }

        private void btnLoadListFromClipboard_Click(object sender, EventArgs e)
        {
            // Backslashes are escaped first so that the backslashes added for *, ( and ) are not
            // escaped again; for example, "a*b" becomes "a\2ab". Blank lines are dropped.
            var names = Clipboard.GetText().Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries).Select(n => n.Trim().Replace("\\", "\\5c").Replace("*", "\\2a").Replace("(", "\\28").Replace(")", "\\29")).Where(n => n.Length > 0).ToList();
            if (names.Count == 0) return;
            // Every name is tried against five attributes in a single OR filter, so two pasted
            // names yield ten terms.
            string filter = "(|" + string.Concat(names.Select(n => $"(distinguishedName={n})(cn={n})(sAMAccountName={n})(mail={n})(userPrincipalName={n})")) + ")";
            LoadContents(false, filter, (string)_dse.Properties["distinguishedName"].Value, TriState.True);
        }

        private void btnNewOU_Click(object sender, EventArgs e)
        {
            string name = Interaction.InputBox("Name of the new organizational unit:", "New OU");
            if (name.Length == 0 || AdTree.SelectedEntry == null) return;
            // The new OU is written to the directory under the selected container by
            // CommitChanges; the tree and the grid then reload so it shows up.
            using (var ou = AdTree.SelectedEntry.Children.Add("OU=" + name, "organizationalUnit")) ou.CommitChanges();
            AdTree.RefreshSelected();
            LoadContents();
        }

        private void btnCancelSubcontainerLoad_Click(object sender, EventArgs e) => _cancelLoad = true;

        private void btnCloseCaption_Click(object sender, EventArgs e) => grpCaption.Hide();
    }
}
