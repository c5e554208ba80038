// Stand-in for the Microsoft Graph PowerShell cmdlets (users, licences, domains, organization, applications, directory roles): each reads or writes the tenant directory (slapd) under the signed-in account.
using System.Collections;
using System.Collections.Generic;
using System.DirectoryServices;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace System.Management.Automation
{
    internal sealed partial class Exchange
    {
        internal static Exchange Graph;

        internal static readonly Dictionary<string, Func<Invocation, object>> GraphCmdlets = new Dictionary<string, Func<Invocation, object>>(StringComparer.OrdinalIgnoreCase)
        {
            ["Get-MgUser"] = i => G().GetMgUser(i),
            ["New-MgUser"] = i => G().NewMgUser(i),
            ["Update-MgUser"] = i => { G().SetUser(i, G().MgUser(i.Get("UserId", 0))); return null; },
            ["Remove-MgUser"] = i => { var r = G().MgUser(i.Get("UserId", 0)); G().Ldap(c => c.Rename(Dn(r.Path), "CN=" + G().IdOf(r), G().Deleted, false)); return null; },
            ["Remove-MgDirectoryDeletedItem"] = i => { var id = i.Str("DirectoryObjectId", 0); var r = G().ById(G().Deleted, "", id); G().Ldap(c => c.Delete(Dn(r.Path))); return null; },
            ["Get-MgDomain"] = i => G().Tenant("aadDomain").Where(d => i.Get("DomainId", 0) == null || i.Str("DomainId", 0).Equals(Str(d, "cn"), StringComparison.OrdinalIgnoreCase)).Select(DomainObject).ToList(),
            ["Get-MgSubscribedSku"] = i => G().Skus().Select(G().SkuObject).ToList(),
            ["Set-MgUserLicense"] = i => G().SetLicense(i),
            ["Get-MgUserLicenseDetail"] = i => G().LicenseDetail(G().MgUser(i.Get("UserId", 0))),
            ["Get-MgOrganization"] = i => G().Organization(),
            ["Get-MgApplication"] = i => G().Applications(i),
            ["New-MgApplication"] = i => G().NewApplication(i),
            ["Update-MgApplication"] = i => { G().UpdateApplication(i); return null; },
            ["Get-MgDirectoryRole"] = i => G().Tenant("aadDirectoryRole").Select(G().RoleObject).ToList(),
            ["Get-MgDirectoryRoleMember"] = i => G().RoleMembers(i),
            ["New-MgDirectoryRoleMemberByRef"] = i => { G().AddRoleMember(i); return null; },
        };

        private static Exchange G() => Graph ?? throw new RuntimeException("Authentication needed. Please call Connect-MgGraph.", "AuthenticationNeeded", ErrorCategory.AuthenticationError, null);

        private static readonly string[] UserMap = { "DisplayName", "displayName", "GivenName", "givenName", "Surname", "sn", "UserPrincipalName", "userPrincipalName", "MailNickname", "mailNickname",
            "Mail", "mail", "UsageLocation", "usageLocation", "PasswordPolicies", "passwordPolicies", "City", "l", "State", "st", "PostalCode", "postalCode", "StreetAddress", "street", "Country", "co",
            "Department", "department", "JobTitle", "title", "MobilePhone", "mobile", "OfficeLocation", "physicalDeliveryOfficeName", "PreferredLanguage", "preferredLanguage", "CompanyName", "company",
            "BusinessPhones", "telephoneNumber", "OtherMails", "otherMailbox" };
        private static readonly string[] MultiValued = { "BusinessPhones", "OtherMails" };
        private static readonly string[] DefaultUserProps = { "Id", "BusinessPhones", "DisplayName", "GivenName", "JobTitle", "Mail", "MobilePhone", "OfficeLocation", "PreferredLanguage", "Surname", "UserPrincipalName" };
        private const string ExchangePlan = "^exchange(?:.(?!archive|foundation|analytics))+$";

        private string Deleted => "CN=Deleted Objects," + DomainNC;
        private string TenantDir => "CN=Tenant Directory," + DomainNC;
        private string IdOf(SearchResult r) => (GuidOf(r, "objectGUID") ?? Guid.Empty).ToString();
        private static string IdFilter(Guid g) => "(objectGUID=" + string.Concat(g.ToByteArray().Select(b => "\\" + b.ToString("x2"))) + ")";
        private static bool Flag(SearchResult r, string a) => string.Equals(Str(r, a), "TRUE", StringComparison.OrdinalIgnoreCase);
        private static DateTime? When(string v) => v == null ? (DateTime?)null : DateTime.ParseExact(v.Substring(0, 14), "yyyyMMddHHmmss", CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal);
        private static RuntimeException NotFound(string id) => new RuntimeException($"Resource '{id}' does not exist or one of its queried reference-property objects are not present.", "Request_ResourceNotFound", ErrorCategory.ObjectNotFound, id);
        private IEnumerable<SearchResult> Tenant(string cls) => Search(TenantDir, $"(objectClass={cls})", SearchScope.OneLevel);
        private SearchResult ById(string root, string cls, string id) =>
            (Guid.TryParse(id, out var g) ? Search(root, $"(&{cls}{IdFilter(g)})", SearchScope.OneLevel).FirstOrDefault() : null) ?? throw NotFound(id);

        private IEnumerable<SearchResult> MgUsers(string filter = "") =>
            Search(DomainNC, $"(&(objectClass=user)(!(objectClass=computer))(userPrincipalName=*){filter})", SearchScope.Subtree).Where(r => !Dn(r.Path).EndsWith("," + Deleted, StringComparison.OrdinalIgnoreCase)).ToList();

        private SearchResult MgUser(object id)
        {
            var s = Interpreter.Text(id);
            return MgUsers(Guid.TryParse(s, out var g) ? IdFilter(g) : $"(userPrincipalName={Esc(s)})").FirstOrDefault() ?? throw NotFound(s);
        }

        private static Dictionary<string, string[]> Licences(SearchResult r) => All(r, "assignedLicense").ToDictionary(v => v.Split(';')[0],
            v => v.Contains(';') ? v.Substring(v.IndexOf(';') + 1).Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries) : new string[0], StringComparer.OrdinalIgnoreCase);

        private PSObject UserObject(SearchResult r)
        {
            var o = new PSObject().Note("Id", IdOf(r));
            for (int k = 0; k < UserMap.Length; k += 2) o.Note(UserMap[k], MultiValued.Contains(UserMap[k]) ? (object)All(r, UserMap[k + 1]) : Str(r, UserMap[k + 1]));
            int.TryParse(Str(r, "userAccountControl"), out var uac);
            var lics = Licences(r);
            var plans = Skus().Where(s => lics.ContainsKey(s.Id)).SelectMany(s => s.Plans.Where(p => !lics[s.Id].Contains(p.id, StringComparer.OrdinalIgnoreCase)));
            // Every On-premises field, LastPasswordChangeDateTime and DeletedDateTime are always
            // null in this stub, unlike Microsoft Graph, which fills them for directory-synced
            // users, changed passwords and deleted users.
            return o.Note("AccountEnabled", (uac & 2) == 0).Note("ProxyAddresses", All(r, "proxyAddresses")).Note("CreatedDateTime", When(Str(r, "whenCreated")))
                .Note("AssignedLicenses", lics.Select(l => new PSObject().Note("SkuId", l.Key).Note("DisabledPlans", l.Value)).ToArray())
                .Note("AssignedPlans", plans.Select(p => new PSObject().Note("ServicePlanId", p.id).Note("Service", p.name.Split('_')[0].ToLowerInvariant()).Note("CapabilityStatus", "Enabled")).ToArray())
                .Note("OnPremisesImmutableId", null).Note("OnPremisesSyncEnabled", null).Note("OnPremisesLastSyncDateTime", null).Note("LastPasswordChangeDateTime", null).Note("DeletedDateTime", null);
        }

        private static PSObject Selected(PSObject o, object property)
        {
            var keep = property == null ? DefaultUserProps : Commands.Many(property).SelectMany(p => Interpreter.Text(p).Split(',')).Select(p => p.Trim()).Concat(new[] { "Id" }).ToArray();
            foreach (var n in o.Notes) if (!keep.Contains(n.Name, StringComparer.OrdinalIgnoreCase)) n.Value = null;
            return o;
        }

        // OData $filter as the code sends it: startswith(p,'v'), p eq|ne value, p/$count eq n, joined with and/or.
        private static Func<PSObject, bool> OData(string filter)
        {
            var ors = Regex.Split(filter, @"\s+or\s+", RegexOptions.IgnoreCase).Select(o => Regex.Split(o, @"\s+and\s+", RegexOptions.IgnoreCase).Select(c =>
            {
                var m = Regex.Match(c.Trim(), @"^startswith\((\w+),\s*'(.*)'\)$", RegexOptions.IgnoreCase);
                if (m.Success) return (Func<PSObject, bool>)(u => Interpreter.Text(Interpreter.GetMember(u, m.Groups[1].Value)).StartsWith(m.Groups[2].Value.Replace("''", "'"), StringComparison.OrdinalIgnoreCase));
                m = Regex.Match(c.Trim(), @"^(\w+)(/\$count)?\s+(eq|ne)\s+(?:'(.*)'|(\S+))$", RegexOptions.IgnoreCase);
                if (!m.Success) throw new RuntimeException($"Invalid filter clause: {c}", "Request_UnsupportedQuery", ErrorCategory.InvalidArgument, filter);
                return u =>
                {
                    var v = Interpreter.GetMember(u, m.Groups[1].Value);
                    var s = m.Groups[2].Success ? Commands.Many(v).Count().ToString() : Interpreter.Text(v);
                    return string.Equals(s, m.Groups[4].Success ? m.Groups[4].Value.Replace("''", "'") : m.Groups[5].Value, StringComparison.OrdinalIgnoreCase) == (m.Groups[3].Value.ToLowerInvariant() == "eq");
                };
            }).ToList()).ToList();
            return u => ors.Any(a => a.All(c => c(u)));
        }

        // $search "property:term" (the code sends one term).
        private static Func<PSObject, bool> Term(string search)
        {
            var t = search.Trim('"');
            var k = t.IndexOf(':');
            return u => Interpreter.Text(Interpreter.GetMember(u, t.Substring(0, k))).IndexOf(t.Substring(k + 1), StringComparison.OrdinalIgnoreCase) >= 0;
        }

        private object GetMgUser(Invocation i)
        {
            if (i.Get("UserId", 0) is object id) return Selected(UserObject(MgUser(id)), i.Get("Property"));
            var list = MgUsers().Select(UserObject);
            if (i.Str("Filter") is string f) list = list.Where(OData(f));
            // A search here runs without the ConsistencyLevel eventual header, unlike Microsoft
            // Graph, which rejects $search on users unless that header is sent; CountVariable
            // below is likewise filled without it.
            if (i.Str("Search") is string s) list = list.Where(Term(s));
            var all = list.ToList();
            if (i.Str("CountVariable") is string cv && cv.Length > 0) i.Ip.SetVar(cv.TrimStart('$'), all.Count);
            return all.Take(i.Switch("All") ? int.MaxValue : Convert.ToInt32(i.Get("Top") ?? i.Get("PageSize") ?? 100)).Select(o => Selected(o, i.Get("Property"))).ToList();
        }

        private void CheckDomain(string host, string message)
        {
            if (!Tenant("aadDomain").Any(d => Flag(d, "isVerified") && (host.Equals(Str(d, "cn"), StringComparison.OrdinalIgnoreCase) || host.EndsWith("." + Str(d, "cn"), StringComparison.OrdinalIgnoreCase))))
                throw new RuntimeException(message, "Request_BadRequest", ErrorCategory.InvalidArgument, host);
        }

        private object NewMgUser(Invocation i)
        {
            foreach (var p in new[] { "AccountEnabled", "DisplayName", "MailNickname", "PasswordProfile", "UserPrincipalName" })
                if (!i.Has(p)) throw new RuntimeException($"Invalid value specified for property '{char.ToLowerInvariant(p[0]) + p.Substring(1)}' of resource 'User'.", "Request_BadRequest", ErrorCategory.InvalidArgument, p);
            var upn = i.Str("UserPrincipalName");
            CheckDomain(upn.Substring(upn.IndexOf('@') + 1), "The domain portion of the userPrincipalName property is invalid. You must use one of the verified domain names in your organization.");
            if (MgUsers($"(userPrincipalName={Esc(upn)})").Any())
                throw new RuntimeException("Another object with the same value for property userPrincipalName already exists.", "Request_BadRequest", ErrorCategory.InvalidOperation, upn);
            var g = Guid.NewGuid();
            var dn = $"CN={RdnEsc(i.Str("MailNickname"))},OU=Users,{DomainNC}";
            Add(dn, ("objectClass", "user"), ("objectCategory", "person"), ("cn", i.Str("MailNickname")), ("objectGUID", g.ToByteArray()), ("objectSid", CloudSid(g)), ("whenCreated", Now), ("userAccountControl", 512));
            SetUser(i, Search(dn, "(objectClass=*)", SearchScope.Base).First());
            return UserObject(MgUser(g));
        }

        private void SetUser(Invocation i, SearchResult r)
        {
            var changes = new List<(string, object)>();
            foreach (var kv in i.Named)
            {
                var v = Interpreter.Base(kv.Value);
                switch (kv.Key.ToLowerInvariant())
                {
                    case "userid": case "erroraction": case "confirm": continue;
                    case "accountenabled":
                        int.TryParse(Str(r, "userAccountControl"), out var uac);
                        changes.Add(("userAccountControl", Interpreter.IsTrue(v) ? uac & ~2 : uac | 2)); continue;
                    case "passwordprofile":
                        if (Interpreter.GetMember(v, "Password") is object pw) changes.Add(("userPassword", Interpreter.Text(pw)));
                        changes.Add(("pwdLastSet", Interpreter.IsTrue(Interpreter.GetMember(v, "ForceChangePasswordNextSignIn")) ? "0" : DateTime.UtcNow.ToFileTimeUtc().ToString())); continue;
                }
                var k = Array.FindIndex(UserMap, m => m.Equals(kv.Key, StringComparison.OrdinalIgnoreCase));
                if (k < 0 || k % 2 != 0) throw new RuntimeException($"A parameter cannot be found that matches parameter name '{kv.Key}'.", "NamedParameterNotFound", ErrorCategory.InvalidArgument, kv.Key);
                var empty = v == null || (v is string s && s.Length == 0);
                if (!empty || r.Properties.Contains(UserMap[k + 1]))
                    changes.Add((UserMap[k + 1], empty ? null : MultiValued.Contains(UserMap[k]) ? (object)Commands.Many(v).Select(Interpreter.Text).ToArray() : Interpreter.Text(v)));
            }
            if (changes.Count > 0) Write(Dn(r.Path), changes.ToArray());
        }

        private sealed class Sku { internal string Id, Part; internal int Prepaid; internal (string id, string name)[] Plans; }

        private IEnumerable<Sku> Skus() => Tenant("aadSubscribedSku").Select(r => new Sku
        {
            Id = Str(r, "skuId"), Part = Str(r, "skuPartNumber"), Prepaid = int.Parse(Str(r, "prepaidUnits") ?? "0"),
            Plans = All(r, "servicePlan").Select(p => (p.Split(';')[0], p.Split(';')[1])).ToArray()
        }).ToList();

        private int Consumed(Sku s) => MgUsers($"(|(assignedLicense={Esc(s.Id)})(assignedLicense={Esc(s.Id)};*))").Count();
        private static PSObject PlanObject((string id, string name) p, string status) => new PSObject().Note("ServicePlanId", p.id).Note("ServicePlanName", p.name).Note("ProvisioningStatus", status).Note("AppliesTo", "User");

        /// <summary>
        /// CapabilityStatus is always Enabled, AppliesTo always User, and the Suspended, Warning
        /// and LockedOut counts are always 0 in this stub, unlike Microsoft Graph, which reports
        /// each subscription's real state and units.
        /// </summary>
        private PSObject SkuObject(Sku s) => new PSObject().Note("Id", s.Id).Note("SkuId", s.Id).Note("SkuPartNumber", s.Part).Note("AppliesTo", "User").Note("CapabilityStatus", "Enabled")
            .Note("ConsumedUnits", Consumed(s)).Note("PrepaidUnits", new PSObject().Note("Enabled", s.Prepaid).Note("Suspended", 0).Note("Warning", 0).Note("LockedOut", 0))
            .Note("ServicePlans", s.Plans.Select(p => PlanObject(p, "Success")).ToArray());

        private object LicenseDetail(SearchResult r)
        {
            var lics = Licences(r);
            return Skus().Where(s => lics.ContainsKey(s.Id)).Select(s => new PSObject().Note("Id", s.Id).Note("SkuId", s.Id).Note("SkuPartNumber", s.Part)
                .Note("ServicePlans", s.Plans.Select(p => PlanObject(p, lics[s.Id].Contains(p.id, StringComparer.OrdinalIgnoreCase) ? "Disabled" : "Success")).ToArray())).ToList();
        }

        private object SetLicense(Invocation i)
        {
            var r = MgUser(i.Get("UserId", 0));
            var lics = Licences(r);
            var skus = Skus().ToList();
            var add = i.Get("AddLicenses") is IDictionary one ? new List<object> { one } : Commands.Many(i.Get("AddLicenses")).ToList();
            if (add.Count > 0 && Str(r, "usageLocation") == null)
                throw new RuntimeException("License assignment cannot be done for user with invalid usage location.", "Request_BadRequest", ErrorCategory.InvalidOperation, Str(r, "userPrincipalName"));
            foreach (var id in Commands.Many(i.Get("RemoveLicenses")).Select(Interpreter.Text)) lics.Remove(id);
            foreach (var a in add)
            {
                var id = Interpreter.Text(Interpreter.GetMember(a, "SkuId"));
                var sku = skus.FirstOrDefault(s => s.Id.Equals(id, StringComparison.OrdinalIgnoreCase))
                    ?? throw new RuntimeException($"License {id} does not correspond to a valid company License.", "Request_BadRequest", ErrorCategory.InvalidArgument, id);
                if (!lics.ContainsKey(sku.Id) && Consumed(sku) >= sku.Prepaid)
                    throw new RuntimeException($"Subscription {sku.Part} has no more licenses available.", "Request_BadRequest", ErrorCategory.InvalidOperation, sku.Part);
                lics[sku.Id] = Commands.Many(Interpreter.GetMember(a, "DisabledPlans")).Select(p => Interpreter.Text(Interpreter.GetMember(p, "ServicePlanId") ?? p)).ToArray();
            }
            if (lics.Count > 0 || r.Properties.Contains("assignedLicense"))
                Write(Dn(r.Path), ("assignedLicense", lics.Count == 0 ? null : lics.Select(l => l.Value.Length == 0 ? l.Key : l.Key + ";" + string.Join(",", l.Value)).ToArray()));
            if (Val(r, "homeMDB") == null && skus.Where(s => lics.ContainsKey(s.Id)).Any(s => s.Plans.Any(p => !lics[s.Id].Contains(p.id, StringComparer.OrdinalIgnoreCase) && Regex.IsMatch(p.name, ExchangePlan, RegexOptions.IgnoreCase))))
            {
                var inv = new Invocation { Ip = i.Ip, Input = new List<object>(), First = true, Name = "Enable-Mailbox" };
                inv.Named["Identity"] = Dn(r.Path);
                EnableMailbox(inv);
            }
            return UserObject(MgUser(IdOf(r)));
        }

        /// <summary>
        /// IsRoot is always true and AuthenticationType always Managed in this stub, unlike
        /// Microsoft Graph, where a subdomain reports isRoot false and a federated domain reports
        /// Federated.
        /// </summary>
        private static PSObject DomainObject(SearchResult d) => new PSObject().Note("Id", Str(d, "cn")).Note("IsDefault", Flag(d, "isDefault")).Note("IsInitial", Flag(d, "isInitial"))
            .Note("IsVerified", Flag(d, "isVerified")).Note("IsRoot", true).Note("AuthenticationType", "Managed").Note("SupportedServices", All(d, "supportedService"));

        private object Organization()
        {
            var r = Search(DomainNC, "(objectClass=*)", SearchScope.Base).First();
            // TenantType is always AAD and both notification email lists are always empty in this
            // stub, unlike Microsoft Graph, which returns the tenant's configured values.
            return new PSObject().Note("Id", IdOf(r)).Note("DisplayName", Str(r, "displayName")).Note("Street", Str(r, "street")).Note("City", Str(r, "l")).Note("State", Str(r, "st"))
                .Note("PostalCode", Str(r, "postalCode")).Note("Country", Str(r, "co")).Note("CountryLetterCode", Str(r, "c")).Note("BusinessPhones", All(r, "telephoneNumber"))
                .Note("PreferredLanguage", Str(r, "preferredLanguage")).Note("TenantType", "AAD").Note("CreatedDateTime", When(Str(r, "whenCreated")))
                .Note("OnPremisesSyncEnabled", null).Note("OnPremisesLastSyncDateTime", null).Note("MarketingNotificationEmails", new string[0]).Note("TechnicalNotificationEmails", new string[0])
                .Note("VerifiedDomains", Tenant("aadDomain").Where(d => Flag(d, "isVerified")).Select(d => new PSObject().Note("Name", Str(d, "cn")).Note("IsDefault", Flag(d, "isDefault"))
                    .Note("IsInitial", Flag(d, "isInitial")).Note("Type", "Managed").Note("Capabilities", string.Join(", ", All(d, "supportedService")))).ToArray());
        }

        private PSObject AppObject(SearchResult r) => new PSObject().Note("Id", IdOf(r)).Note("AppId", Str(r, "appId")).Note("DisplayName", Str(r, "displayName")).Note("IdentifierUris", All(r, "identifierUri"));

        private object Applications(Invocation i)
        {
            if (i.Str("ApplicationId", 0) is string id) return AppObject(ById(TenantDir, "(objectClass=aadApplication)", id));
            var list = Tenant("aadApplication").Select(AppObject);
            if (i.Str("SearchString") is string s) list = list.Where(Term(s));
            if (i.Str("Filter") is string f) list = list.Where(OData(f));
            return list.ToList();
        }

        private string[] Uris(Invocation i)
        {
            var uris = Commands.Many(i.Get("IdentifierUris")).Select(Interpreter.Text).ToArray();
            foreach (var u in uris)
                if (Uri.TryCreate(u, UriKind.Absolute, out var uri) && uri.Scheme.StartsWith("http"))
                    CheckDomain(uri.Host, $"Values of identifierUris property must use a verified domain of the organization or its subdomain: '{u}'");
            return uris;
        }

        private object NewApplication(Invocation i)
        {
            var uris = Uris(i);
            var g = Guid.NewGuid();
            Add($"CN={g},{TenantDir}", ("objectClass", "aadApplication"), ("objectCategory", "aadApplication"), ("cn", g.ToString()), ("objectGUID", g.ToByteArray()), ("whenCreated", Now),
                ("displayName", i.Str("DisplayName")), ("appId", Guid.NewGuid().ToString()), ("identifierUri", uris.Length == 0 ? null : uris));
            return AppObject(Search($"CN={g},{TenantDir}", "(objectClass=*)", SearchScope.Base).First());
        }

        private void UpdateApplication(Invocation i)
        {
            var r = ById(TenantDir, "(objectClass=aadApplication)", i.Str("ApplicationId", 0));
            var changes = new List<(string, object)>();
            if (i.Has("IdentifierUris") && (Uris(i) is var uris) && (uris.Length > 0 || r.Properties.Contains("identifierUri"))) changes.Add(("identifierUri", uris.Length == 0 ? null : uris));
            if (i.Has("DisplayName")) changes.Add(("displayName", i.Str("DisplayName")));
            if (changes.Count > 0) Write(Dn(r.Path), changes.ToArray());
        }

        private PSObject RoleObject(SearchResult r) => new PSObject().Note("Id", IdOf(r)).Note("DisplayName", Str(r, "displayName")).Note("RoleTemplateId", Str(r, "roleTemplateId")).Note("Description", Str(r, "description"));

        private object RoleMembers(Invocation i)
        {
            var role = ById(TenantDir, "(objectClass=aadDirectoryRole)", i.Str("DirectoryRoleId", 0));
            // Each member is tagged as a user in @odata.type and carries only a user principal
            // name and display name in this stub, unlike Microsoft Graph, which gives each member
            // its own type, such as a group or service principal.
            return All(role, "member").SelectMany(dn => { try { return Search(dn, "(objectClass=*)", SearchScope.Base).ToList(); } catch (Exception) { return new List<SearchResult>(); } })
                .Select(m => new PSObject().Note("Id", IdOf(m)).Note("DeletedDateTime", null).Note("AdditionalProperties", new Hashtable(StringComparer.OrdinalIgnoreCase)
                    { ["@odata.type"] = "#microsoft.graph.user", ["userPrincipalName"] = Str(m, "userPrincipalName"), ["displayName"] = Str(m, "displayName") })).ToList();
        }

        private void AddRoleMember(Invocation i)
        {
            var role = ById(TenantDir, "(objectClass=aadDirectoryRole)", i.Str("DirectoryRoleId", 0));
            var odata = i.Str("OdataId") ?? Interpreter.Text(Interpreter.GetMember(i.Get("BodyParameter"), "@odata.id"));
            var user = Dn(MgUser(odata.Substring(odata.LastIndexOf('/') + 1)).Path);
            var members = All(role, "member");
            if (members.Contains(user, StringComparer.OrdinalIgnoreCase))
                throw new RuntimeException("One or more added object references already exist for the following modified properties: 'members'.", "Request_BadRequest", ErrorCategory.InvalidOperation, user);
            Write(Dn(role.Path), ("member", members.Concat(new[] { user }).ToArray()));
        }
    }
}
