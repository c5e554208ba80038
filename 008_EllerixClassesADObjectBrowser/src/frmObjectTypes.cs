// frmObjectTypes: the object types the account picker lists (available and enabled), their LDAP filters, and the dialog that picks them.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Ellerix.Classes.ADObjectBrowser
{
    public class frmObjectTypes : Form
    {
        /// <summary>
        /// Every named value is a single bit except DomainObjects, which is USER through
        /// GROUP_UNIVERSAL combined, that is 31.
        /// </summary>
        [Flags]
        public enum DefaultType
        {
            USER = 1, CONTACT = 2, GROUP_GLOBAL = 4, GROUP_DOMAIN_LOCAL = 8, GROUP_UNIVERSAL = 16,
            OrganizationalUnit = 32, Container = 64, Folder = 128, PublicFolder = 256, SiteUbox = 512, BuiltInPFContainer = 1024,
            UserObjects = 2048, DistributionListObjects = 4096, DynamicDistributionObjects = 8192,
            DomainObjects = USER | CONTACT | GROUP_GLOBAL | GROUP_DOMAIN_LOCAL | GROUP_UNIVERSAL
        }

        /// <summary>
        /// Only single-bit types have entries, so a combined value such as DomainObjects is matched
        /// through each of its member bits.
        /// </summary>
        static readonly Dictionary<DefaultType, string> Filters = new Dictionary<DefaultType, string>
        {
            { DefaultType.USER, "(&(objectClass=user)(!(objectClass=computer)))" },
            { DefaultType.CONTACT, "(objectClass=contact)" },
            { DefaultType.GROUP_GLOBAL, "(&(objectClass=group)(|(groupType=2)(groupType=-2147483646)))" },
            { DefaultType.GROUP_DOMAIN_LOCAL, "(&(objectClass=group)(|(groupType=4)(groupType=-2147483644)))" },
            { DefaultType.GROUP_UNIVERSAL, "(&(objectClass=group)(|(groupType=8)(groupType=-2147483640)))" },
            { DefaultType.OrganizationalUnit, "(objectClass=organizationalUnit)" },
            { DefaultType.Container, "(objectClass=container)" },
            { DefaultType.Folder, "(objectClass=msExchPublicFolderTreeContainer)" },
            { DefaultType.PublicFolder, "(objectClass=publicFolder)" },
            { DefaultType.SiteUbox, "(objectClass=site)" },
            { DefaultType.BuiltInPFContainer, "(objectClass=msExchPFTree)" },
            { DefaultType.UserObjects, "(&(|(objectClass=user)(objectClass=organizationalPerson))(!(objectClass=computer)))" },
            { DefaultType.DistributionListObjects, "(|(objectClass=groupOfNames)(objectClass=group))" },
            { DefaultType.DynamicDistributionObjects, "(objectClass=msExchDynamicDistributionList)" },
        };

        readonly CheckedListBox lstTypes = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
        DefaultType _available;

        public frmObjectTypes()
        {
            Text = "Object Types";
            var btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(lstTypes);
            Controls.Add(btnOK);
            AcceptButton = btnOK;
        }

        /// <summary>
        /// The getter always ORs in the enabled types. For example, with USER (1) available and
        /// CONTACT (2) enabled, it returns 3.
        /// </summary>
        public DefaultType AvailableObjectTypes { get => _available | EnabledObjectTypes; set => _available = value; }
        public DefaultType EnabledObjectTypes { get; set; }

        /// <summary>
        /// The list is rebuilt on every call, in Filters order, from the types that are fully
        /// available, and the enabled ones are pre-checked. Cancel leaves EnabledObjectTypes
        /// unchanged and returns false.
        /// </summary>
        public bool Choose(IWin32Window owner)
        {
            lstTypes.Items.Clear();
            foreach (var t in Filters.Keys.Where(t => (AvailableObjectTypes & t) == t))
                lstTypes.Items.Add(t, (EnabledObjectTypes & t) == t);
            if (ShowDialog(owner) != DialogResult.OK) return false;
            // The seed of 0 means that confirming with nothing checked sets EnabledObjectTypes to
            // 0, which the indexer turns into a match-all type filter.
            EnabledObjectTypes = lstTypes.CheckedItems.Cast<DefaultType>().Aggregate((DefaultType)0, (a, t) => a | t);
            return true;
        }

        /// <summary>
        /// No enabled types gives "(objectClass=*)" and one gives its own filter; several are ORed
        /// together. A non-empty extra filter is wrapped in parentheses when needed and ANDed on.
        /// For example, CONTACT plus "mail=*" gives "(&amp;(objectClass=contact)(mail=*))".
        /// </summary>
        public string this[string AdditionalFilter]
        {
            get
            {
                var parts = Filters.Where(f => (EnabledObjectTypes & f.Key) == f.Key).Select(f => f.Value).ToList();
                string types = parts.Count == 0 ? "(objectClass=*)" : parts.Count == 1 ? parts[0] : "(|" + string.Concat(parts) + ")";
                if (string.IsNullOrEmpty(AdditionalFilter)) return types;
                return "(&" + types + (AdditionalFilter.StartsWith("(") ? AdditionalFilter : "(" + AdditionalFilter + ")") + ")";
            }
        }
    }
}
