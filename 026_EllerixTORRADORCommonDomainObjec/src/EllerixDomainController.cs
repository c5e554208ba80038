// A directory server and the account used to bind to it.
using System;
using System.DirectoryServices;
using System.Net;
using static Ellerix.TORRADORCommon.EllerixADHelperClass;

namespace Ellerix.TORRADORCommon.DomainObjects
{
    [Serializable]
    public class EllerixDomainController
    {
        public string DomainControllerName, LdapPort, UserName, Domain, Password;
        public bool IsTarget, IsExchange55, UseSSL;

        public EllerixDomainController() { }

        public EllerixDomainController(string server, string port, string userName, string domain, string password, bool isTarget, bool isExchange55 = false, bool useSSL = false)
        {
            DomainControllerName = server; LdapPort = port; UserName = userName; Domain = domain; Password = password;
            IsTarget = isTarget; IsExchange55 = isExchange55; UseSSL = useSSL;
        }

        /// <summary>
        /// Returns a new credential on each call, built from the current field values.
        /// </summary>
        public NetworkCredential Credentials => new NetworkCredential(UserName, Password, Domain);

        public string LDAPPath => "LDAP://" + DomainControllerName + ":" + LdapPort;

        /// <summary>
        /// Each read binds RootDSE to find the domain naming context, then binds that context to
        /// read dNSHostName. When that value is empty, the configured server name is returned
        /// instead.
        /// </summary>
        public string DomainControllerFQDN => GetStringProp(Bind(DomainNamingContext), "dNSHostName", "\r") is var h && h != "" ? h : DomainControllerName;

        public EllerixADHelperClass.EllerixADHelper.EXServerInfo Exchange2010OrHigher_PowerShellRemoteHost;
        public MigrationSelection Exchange2010OrHigher_JumpMailbox = new MigrationSelection();

        [Serializable]
        public class DomainControllersInfo
        {
            public int TotalDCs;
        }

        private DomainControllersInfo _dcInfo;
        /// <summary>
        /// Counts the computer objects whose userAccountControl has bit 8192 set, using the LDAP
        /// bitwise-AND matching rule. Any failure leaves the count at 1, the result is never below
        /// 1, and it is cached in _dcInfo, which is serialized along with the object.
        /// </summary>
        public DomainControllersInfo DcInfo
        {
            get
            {
                if (_dcInfo != null) return _dcInfo;
                int n = 1;
                try
                {
                    using (var ds = new DirectorySearcher(GetDirObject(), "(&(objectCategory=computer)(userAccountControl:1.2.840.113556.1.4.803:=8192))"))
                        n = Math.Max(1, ds.FindAll().Count);
                }
                catch (Exception) { }
                return _dcInfo = new DomainControllersInfo { TotalDCs = n };
            }
        }

        [Serializable]
        public class CompanyInfo
        {
            public string DisplayName;
            public bool OnPremisesSyncEnabled;
            public DateTime? OnPremisesLastSyncDateTime;
            public override string ToString() => DisplayName + (OnPremisesSyncEnabled ? " (directory synchronisation on)" : "");
        }

        /// <summary>
        /// The bind error goes into a local that is dropped, so callers see only the returned
        /// entry, which may be null.
        /// </summary>
        private static DirectoryEntry Bind(string path, string domain, string userName, string password, bool is55)
        {
            Exception ex = null;
            return EllerixADHelper.GetAdObject(path, domain, userName, password, is55, false, ref ex);
        }

        private DirectoryEntry Bind(string dn) => Bind("LDAP://" + DomainControllerName + ":" + LdapPort + "/" + dn, Domain, UserName, Password, IsExchange55);

        /// <summary>
        /// Every call binds RootDSE again; nothing is cached.
        /// </summary>
        private string RootDse(string name) => GetStringProp(Bind("RootDSE"), name, "\r");

        public string DomainNamingContext => RootDse("defaultNamingContext");

        /// <summary>
        /// With useGC set, the forest root naming context from RootDSE is bound instead of the
        /// domain one, still through the same server and LdapPort.
        /// </summary>
        public DirectoryEntry GetDirObject(bool useGC = false) => Bind(useGC ? RootDse("rootDomainNamingContext") : DomainNamingContext);

        public DirectoryEntry GetFirstGcSearchRoot() => GetDirObject(true);

        /// <summary>
        /// Returns true only when RootDSE binds and reports a non-empty configurationNamingContext;
        /// port is concatenated as given.
        /// </summary>
        public static bool IsAdBasedLdapServer(string server, object port, string userName, string domain, string password, bool isExchange55 = false)
        {
            var dse = Bind("LDAP://" + server + ":" + port + "/RootDSE", domain, userName, password, isExchange55);
            return dse != null && !string.IsNullOrEmpty(GetStringProp(dse, "configurationNamingContext", "\r"));
        }
    }
}
