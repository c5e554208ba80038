/*
 * Part of an account picker form that browses a directory tree. Each constructor gives a
 * ClassItems helper its root entry, either one built from the logon server or one the caller
 * passes in, and sets up the LDAP attribute list and one data-source column per attribute.
 * CreateDirectorySearcher builds a paged, subtree-agnostic searcher whose page size is 99 when the
 * naming context ends in an o= component and 1000 otherwise. PropsToRetrieve turns the grid's
 * visible bound columns into a comma list. The control properties move their Click handler from
 * the old control to the new one whenever a control is assigned.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.DirectoryServices;
using System.IO;
using System.Net;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using ComponentFactory.Krypton.Toolkit;
using Infragistics.Win.UltraWinDataSource;
using Infragistics.Win.UltraWinGrid;
using Microsoft.VisualBasic;
using LDAP = Ellerix.CommonClasses.LDAP;
using Ellerix.Classes.ADObjectBrowser;
using Ellerix.Classes.ADObjectBrowser.My;
using WindowsEnvironment;

namespace Ellerix.Classes.ADObjectBrowser
{

    public partial class frmAccountPicker : KryptonForm
    {
        /// <summary>
        /// Builds the picker rooted at the current logon server unless InitWithLogonServer is
        /// false. _initializing is true for the whole body and is cleared only at the end.
        /// </summary>
        public frmAccountPicker(Boolean InitWithLogonServer = true, String[] LdapPropsToCollect = null)
        {
            _types = new frmObjectTypes();
            _initializing = true;
            InitializeComponent();
            this.Load += frmAccountPicker_Load;
            this.Shown += frmAccountPicker_Shown;

            _theseClassItems = new ClassItems(this);

            try
            {
                if (InitWithLogonServer)
                    _theseClassItems.SetRoot(new DirectoryEntry(@"LDAP://" + Interaction.Environ("logonserver").Replace(@"\", "")), "");
            }
            catch (Exception ex)
            {
            }

            // Without a caller list, the attributes collected are distinguishedName, name and cn,
            // in that order.
            CollectedProps = LdapPropsToCollect == null
                ? new List<String>(new[] { "distinguishedName", "name", "cn" })
                : new List<String>(LdapPropsToCollect);

            // Adds one Object-typed column per collected attribute, in list order, so the column
            // names match CollectedProps exactly.
            dsCollectedProps = new UltraDataSource();
            foreach (String field in CollectedProps)
                dsCollectedProps.Band.Columns.Add(field, typeof(Object));

            _initializing = false;
        }

        /// <summary>
        /// Builds the picker on a caller-supplied root, optionally limited by ContainerFilter.
        /// Unlike the other constructor, it does not set _initializing, and it does not catch
        /// failures from SetRoot.
        /// </summary>
        public frmAccountPicker(DirectoryEntry root, String ContainerFilter = "", String[] LdapPropsToCollect = null)
        {
            _types = new frmObjectTypes();
            InitializeComponent();
            this.Load += frmAccountPicker_Load;
            this.Shown += frmAccountPicker_Shown;
            CollectedProps = LdapPropsToCollect == null
                ? new List<String>(new[] { "distinguishedName", "name", "cn" })
                : new List<String>(LdapPropsToCollect);

            dsCollectedProps = new UltraDataSource();
            foreach (String field in CollectedProps)
                dsCollectedProps.Band.Columns.Add(field, typeof(Object));

            _theseClassItems = new ClassItems(this);

            // Reads the entry's non-public "credentials" field by reflection so later binds can
            // reuse the caller's credentials. If that field is absent, GetField yields null and
            // this line throws.
            _creds = (NetworkCredential)root.GetType().GetField("credentials", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(root);
            // Called after _creds is set, so anything SetRoot does already has the credentials
            // available.
            _theseClassItems.SetRoot(root, ContainerFilter);
        }

        /// <summary>
        /// Builds a searcher on RootDE with the given scope and filter, loading only the listed
        /// attributes. A null or empty list leaves PropertiesToLoad empty. The page size starts at
        /// 99 and is then chosen from the first branch that applies: a rootDSE path, a path with no
        /// server-to-DN slash, or any other path.
        /// </summary>
        private static DirectorySearcher CreateDirectorySearcher(
    DirectoryEntry RootDE, SearchScope Scope, String Filter, params String[] PropertiesToLoad)
        {
            DirectorySearcher ds = new DirectorySearcher(RootDE);

            DirectorySearcher searcher = ds;
            searcher.PropertiesToLoad.Clear();
            if (PropertiesToLoad != null && PropertiesToLoad.Length > 0)
                searcher.PropertiesToLoad.AddRange(PropertiesToLoad);
            searcher.SearchScope = Scope;
            searcher.PageSize = 99;

            // Only whether "rootdse" appears anywhere in the path matters; its position is not
            // used further.
            int rootDseIndex = RootDE.Path.IndexOf("rootdse", StringComparison.OrdinalIgnoreCase);

            if (rootDseIndex >= 0)
            {

                try
                {
                    // The $ anchor means only the last component counts. For example, "ou=x,o=org"
                    // gives 99, while "dc=corp,dc=local" gives 1000.
                    if (Regex.IsMatch(LDAP.Common.GetStringProp(RootDE, "defaultNamingContext", "\r"), @"(?:,|^)o=[!-ÿ]+$"))
                    {
                        searcher.PageSize = 99;
                    }
                    else
                    {
                        searcher.PageSize = 1000;
                    }
                }
                catch (Exception ex)
                {

                    // Reached when defaultNamingContext cannot be read.
                    try
                    {
                        // This writes two log entries: one with the bind user name, and one with
                        // the message and the stack trace, where "Ellerix" is replaced
                        // case-insensitively by "Application". A failure to write the log is
                        // ignored so that the search still gets built.
                        File.AppendAllText(MyProject.Application.Info.DirectoryPath +
                                                "\\UnhandledExceptions.txt",
                            DateAndTime.Now.ToString("s") + ":: " + Process.GetCurrentProcess().ProcessName + " - " + RootDE.Username + "\r\n");
                        File.AppendAllText(MyProject.Application.Info.DirectoryPath +
                                                "\\UnhandledExceptions.txt",
                            DateAndTime.Now.ToString("s") + ":: " + Process.GetCurrentProcess().ProcessName + " - " + ex.Message + "\r\n" +
                            Strings.Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) + "\r\n\r\n");
                    }
                    catch (Exception x)
                    {
                    }

                    try
                    {
                        // Falls back to the first entry of namingContexts; the multiple values
                        // come back joined by \r.
                        var LdapNamingContext = LDAP.Common.GetStringProp(RootDE, "namingcontexts", "\r").Split('\r');
                        if (LdapNamingContext != null && LdapNamingContext.Length > 0)
                        {
                            if (Regex.IsMatch(LdapNamingContext[0], @"(?:,|^)o=[ -ÿ]+$"))
                            {
                                searcher.PageSize = 99;
                            }
                            else
                            {
                                searcher.PageSize = 1000;
                            }
                        }
                    }
                    catch (Exception irx)
                    {

                        // If namingContexts also fails, another log entry is appended and the page
                        // size stays at the 99 set above.
                        try
                        {
                            File.AppendAllText(MyProject.Application.Info.DirectoryPath +
                                                    "\\UnhandledExceptions.txt",
                                DateAndTime.Now.ToString("s") + ":: " + Process.GetCurrentProcess().ProcessName + " - " + ex.Message + "\r\n" +
                                Strings.Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) + "\r\n\r\n");
                        }
                        catch (Exception x)
                        {
                        }
                    }

                }
            }
            else if (!Regex.IsMatch(RootDE.Path, "(?<!/|:)/"))
            {
                if (Regex.IsMatch(RootDE.Name, @"(?:,|^)o=[!-ÿ]+$"))
                {
                    searcher.PageSize = 99;
                }
                else
                {
                    searcher.PageSize = 1000;
                }
            }
            else if (Regex.IsMatch(RootDE.Path, @"(?:,|/)o=[!-ÿ]+$"))
            {
                searcher.PageSize = 99;
            }
            else
            {
                searcher.PageSize = 1000;
            }
            // Chases only external referrals.
            searcher.ReferralChasing = ReferralChasingOption.External;
            searcher.Filter = Filter;

            // Server, client and per-page time limits are each five minutes.
            searcher.ServerTimeLimit = new TimeSpan(0, 5, 0);
            searcher.ClientTimeout = new TimeSpan(0, 5, 0);
            searcher.ServerPageTimeLimit = new TimeSpan(0, 5, 0);
            // ds and searcher are the same object, so every setting above is on the returned
            // searcher.
            return ds;
        }

        /// <summary>
        /// Joins the Tag of each visible, bound column in band 0, in column order. For example,
        /// tags "cn" and "mail" give "cn,mail". Every such column needs a non-null Tag.
        /// </summary>
        private string PropsToRetrieve()
        {
            var sb = new System.Text.StringBuilder();
            foreach (UltraGridColumn col in gridMain.DisplayLayout.Bands[0].Columns)
            {
                if (!col.Hidden && col.IsBound)
                {
                    sb.Append(col.Tag.ToString()).Append(",");
                }
            }
            // Drops the trailing comma. If no column qualifies, Length is 0, and setting it to -1
            // throws ArgumentOutOfRangeException.
            sb.Length -= 1;
            return sb.ToString();
        }

        /// <summary>
        /// The setter takes btnConnectAs_Click off the previous button and puts it on the new one,
        /// so only the current button raises it. Synchronized setters lock on the form instance.
        /// </summary>
        internal virtual KryptonButton btnConnectAs
        {
            get
            {
                return _btnConnectAs;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnConnectAs_Click;
                if (_btnConnectAs != null)
                {
                    _btnConnectAs.Click -= eventHandler;
                }

                _btnConnectAs = value;
                if (_btnConnectAs != null)
                {
                    _btnConnectAs.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Same rewiring pattern as btnConnectAs, using btnCancelSubcontainerLoad_Click.
        /// </summary>
        internal virtual KryptonButton btnCancelSubcontainerLoad
        {
            get
            {
                return _btnCancelSubcontainerLoad;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnCancelSubcontainerLoad_Click;
                if (_btnCancelSubcontainerLoad != null)
                {
                    _btnCancelSubcontainerLoad.Click -= eventHandler;
                }

                _btnCancelSubcontainerLoad = value;
                if (_btnCancelSubcontainerLoad != null)
                {
                    _btnCancelSubcontainerLoad.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Stores the progress bar only; no events are attached.
        /// </summary>
        internal virtual Infragistics.Win.UltraWinProgressBar.UltraProgressBar progressSubcontainers
        {
            get
            {
                return _progressSubcontainers;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _progressSubcontainers = value;
            }
        }

        /// <summary>
        /// Rewires btnGoUpContainer_Click, a handler whose name differs from the property's,
        /// whenever the button is replaced.
        /// </summary>
        internal virtual KryptonButton btnGoUp
        {
            get
            {
                return _btnGoUp;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnGoUpContainer_Click;
                if (_btnGoUp != null)
                {
                    _btnGoUp.Click -= eventHandler;
                }

                _btnGoUp = value;
                if (_btnGoUp != null)
                {
                    _btnGoUp.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Rewires btnLoadListFromClipboard_Click whenever the button is replaced.
        /// </summary>
        internal virtual KryptonButton btnLoadListFromClipboard
        {
            get
            {
                return _btnLoadListFromClipboard;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnLoadListFromClipboard_Click;
                if (_btnLoadListFromClipboard != null)
                {
                    _btnLoadListFromClipboard.Click -= eventHandler;
                }

                _btnLoadListFromClipboard = value;
                if (_btnLoadListFromClipboard != null)
                {
                    _btnLoadListFromClipboard.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Rewires btnChangeServer_Click whenever the button is replaced.
        /// </summary>
        internal virtual KryptonButton btnChangeServer
        {
            get
            {
                return _btnChangeServer;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnChangeServer_Click;
                if (_btnChangeServer != null)
                {
                    _btnChangeServer.Click -= eventHandler;
                }

                _btnChangeServer = value;
                if (_btnChangeServer != null)
                {
                    _btnChangeServer.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Rewires btnRefresh_Click whenever the button is replaced.
        /// </summary>
        internal virtual KryptonButton btnRefresh
        {
            get
            {
                return _btnRefresh;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnRefresh_Click;
                if (_btnRefresh != null)
                {
                    _btnRefresh.Click -= eventHandler;
                }

                _btnRefresh = value;
                if (_btnRefresh != null)
                {
                    _btnRefresh.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Stores the header group only; no events are attached.
        /// </summary>
        internal virtual KryptonHeaderGroup grpCaption
        {
            get
            {
                return _grpCaption;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _grpCaption = value;
            }
        }

        /// <summary>
        /// The same rewiring applied to a header-group button spec rather than a KryptonButton,
        /// using btnCloseCaption_Click.
        /// </summary>
        internal virtual ButtonSpecHeaderGroup btnCloseCaption
        {
            get
            {
                return _btnCloseCaption;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnCloseCaption_Click;
                if (_btnCloseCaption != null)
                {
                    _btnCloseCaption.Click -= eventHandler;
                }

                _btnCloseCaption = value;
                if (_btnCloseCaption != null)
                {
                    _btnCloseCaption.Click += eventHandler;
                }
            }
        }

        /// <summary>
        /// Stores the caption label only; no events are attached.
        /// </summary>
        internal virtual System.Windows.Forms.Label lblCaption
        {
            get
            {
                return _lblCaption;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _lblCaption = value;
            }
        }

        /// <summary>
        /// Rewires btnNewOU_Click whenever the button is replaced. Assigning null just detaches the
        /// handler from the old button.
        /// </summary>
        internal virtual KryptonButton btnNewOU
        {
            get
            {
                return _btnNewOU;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = btnNewOU_Click;
                if (_btnNewOU != null)
                {
                    _btnNewOU.Click -= eventHandler;
                }

                _btnNewOU = value;
                if (_btnNewOU != null)
                {
                    _btnNewOU.Click += eventHandler;
                }
            }
        }
    }
}
