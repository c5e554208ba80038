// Makes a one-mailbox batch as the wizard writes it and seeds the source mailbox; compiled and run by mkbatch.sh (see there).
using System.DirectoryServices; using Ellerix.TORRADORCommon; using Ellerix.TORRADORCommon.DomainObjects;
using AD = Ellerix.TORRADORCommon.EllerixADHelperClass; using LDAP = Ellerix.CommonClasses.LDAP;
class MkBatch {
static System.Exception err = null;
static DirectoryEntry Find(string ip, string dn, string sam) { var root = AD.EllerixADHelper.GetAdObject("LDAP://" + ip + ":389/" + dn, "", "Administrator", "P@ssw0rd", false, false, ref err); var r = new DirectorySearcher(root, "(&(objectCategory=person)(sAMAccountName=" + sam + "))").FindOne(); return r == null ? null : r.GetDirectoryEntry(); }
static AD.EllerixADHelper.EX2010Server Server(string ip, DirectoryEntry db) { var s = LDAP.Common.CloneDirEntry(db, AD.GetStringProp(db, "msExchOwningServer", "\r"), ""); return new AD.EllerixADHelper.EX2010Server { ServerName = AD.GetStringProp(s, "name", "\r"), FQDN = ip, DN = AD.GetStringProp(s, "distinguishedName", "\r"), LegDN = AD.GetStringProp(s, "legacyExchangeDN", "\r"), MemberofADSite = "Default-First-Site-Name", IsCASServer = true, IsMailboxServer = true, IsHUBTransport = true, IsE14iorLaterServer = true, IsValid = true, AdminDisplayVersion = AD.GetStringProp(s, "serialNumber", "\r") }; }
// The system mailbox of the user's database, as the wizard keeps it for the MAPI profile (FormMigrationLight.MatchingGridAndTargetStore).
static void SysMbx(Recipient r, string side, DirectoryEntry db) { var d = LDAP.Utilities.SystemMailboxDetailsFromDatabase(db, false); if (d.HadError) throw d.Lasterror; var ap = r.AdditionalProperties;
  ap[side + "SysMbxServer"] = LDAP.Common.GetFQDNFromNetworkAddress(d.SystemMailboxServer); ap[side + "SysMbxDN"] = d.SystemMailboxLegDn; ap[side + "SysMbxServerDN"] = d.SystemMailboxServerLegDN; ap[side + "SysMbxServerSite"] = d.SystemMailboxServerSite;
  ap[side + "SysMbxServerDistinguishedName"] = d.SystemMailboxServerDistinguishedName; ap[side + "SysMbxDatabaseDistinguishedName"] = d.SystemMailboxDatabaseDistinguishedName; }

// The suite's own autodiscover template mailbox of an org (the wizard's server pages create it).
static void Template(EllerixDomainController dc, string serial) { string smtp = ""; int v = serial.Contains("15.2") ? 2019 : serial.Contains("15.1") ? 2016 : serial.Contains("15.0") ? 2013 : 2010;
  // Under Mono its last attribute writes fail (007 writes large integers through an ActiveDs COM object); the account already has its address by then.
  try { LDAP.Utilities.CreateEllerixSystemMailbox(dc.GetDirObject(false), v, ref smtp); } catch (System.Exception) { } }

static void Main() {
var env = System.Environment.GetEnvironmentVariables(); string batch = (string)env["MK_BATCH"], user = (string)env["MK_USER"], src = (string)env["MK_SRC"], tgt = (string)env["MK_TGT"];

var srcDE = Find(src, "DC=source,DC=local", user) ?? throw new System.Exception("no source user " + user);
var mp = new MigrationPackage { IsOem = false, CreatedBy = "SOURCE\\Administrator", BatchGUID = System.Guid.NewGuid(), BatchName = System.IO.Path.GetFileName(batch) };
mp.PackageVersion = mp.PackageVersionConstantInternal;
mp.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2010; mp.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016; mp.MigrationType.IntraOrgMigration = false;
mp.SourceEnvironment.DomainController = new EllerixDomainController(src, "389", "Administrator", "SOURCE", "P@ssw0rd", false);
mp.TargetEnvironment.DomainController = new EllerixDomainController(tgt, "389", "Administrator", "TARGET", "P@ssw0rd", true);
mp.SourceEnvironment.ExchangeOrgInfo = AD.EllerixADHelper.GetExchangeOrgInfoFromForest(src, 389, "SOURCE", "Administrator", "P@ssw0rd", false);
mp.TargetEnvironment.ExchangeOrgInfo = AD.EllerixADHelper.GetExchangeOrgInfoFromForest(tgt, 389, "TARGET", "Administrator", "P@ssw0rd", false);
mp.UISettings.UIDataMigrationOptions.MigrateMailboxFoldersAndData = true; // the wizard's "migrate folders and data" box
mp.SourceEnvironment.MapiAccount = mp.TargetEnvironment.MapiAccount = "Administrator"; mp.SourceEnvironment.MapiPassword = mp.TargetEnvironment.MapiPassword = "P@ssw0rd";
mp.SaveToFile(System.IO.Path.Combine(batch, "Master.dat"));

var ms = new MigrationSelection(srcDE);
var srcDb = LDAP.Common.CloneDirEntry(srcDE, ms.SourceRecipient.SourceMailStoreDN, "");
SysMbx(ms.SourceRecipient, "Source", srcDb);
ms.SourceRecipient.SourceMailStore = AD.GetStringProp(srcDb, "name", "\r"); ms.SourceRecipient.SourceServerName = Server(src, srcDb).ServerName;
string text = "";
if (!AD.EllerixADHelper.MatchUser(false, mp.SourceEnvironment, mp.TargetEnvironment, ms, false, null, "", ref text, false)) throw new System.Exception("no target user matches " + user + " " + text);
// The target database: the user's own, else the first one (the wizard's store assignment page).
var tgtRoot = AD.EllerixADHelper.GetAdObject("LDAP://" + tgt + ":389/CN=Configuration,DC=target,DC=local", "", "Administrator", "P@ssw0rd", false, false, ref err);
var tgtDb = ms.TargetRecipient.TargetMailStoreDN != "" ? LDAP.Common.CloneDirEntry(tgtRoot, ms.TargetRecipient.TargetMailStoreDN, "") : new DirectorySearcher(tgtRoot, "(objectClass=msExchPrivateMDB)").FindOne().GetDirectoryEntry();
// The target's client access servers recorded in the target directory, as the wizard's server page does.
Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.PublishCASsToSolutionsContainer(Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility.ExServerVersion.Exchange2016, mp.TargetEnvironment.DomainController.GetDirObject(false));
var cas = Server(tgt, tgtDb); mp.TargetEnvironment.ExchangeOrgInfo.Exchange2010OrHigherSevers.Add(cas);
var t = ms.TargetRecipient; SysMbx(t, "Target", tgtDb); t.Is2010OrHigherTarget = true; t.CASServer = cas;
string dbName = AD.GetStringProp(tgtDb, "name", "\r"), dbDN = AD.GetStringProp(tgtDb, "distinguishedName", "\r");
if ((string)env["MK_MERGE"] != "1") {
  if (ms.MailboxMergeState == EnumAndConstant.MailboxState.Merge) { ms.MailboxMergeState = EnumAndConstant.MailboxState.Reprovision; t.TargetReprovisionMailStore = dbName; t.TargetReprovisionMailStoreDN = dbDN; t.TargetReprovisionServerName = cas.ServerName; }
  else { ms.MailboxMergeState = EnumAndConstant.MailboxState.Assigned; t.TargetMailStore = "CN=" + dbName; t.TargetMailStoreDN = dbDN; t.TargetServerName = cas.ServerName; }
} else { t.TargetMailStore = "CN=" + dbName; t.TargetServerName = cas.ServerName; }
mp.MigrationSelections.Add(ms);
Template(mp.SourceEnvironment.DomainController, Server(src, srcDb).AdminDisplayVersion);
Template(mp.TargetEnvironment.DomainController, cas.AdminDisplayVersion);

var key = user.ToUpper();
var fp = new FileProps(System.IO.Path.Combine(batch, key + ".dat"), false);
foreach (var kv in new System.Collections.Generic.Dictionary<string, object> { {"displayname", ms.SourceRecipient.DisplayName}, {"smtp", ms.SourceRecipient.get_PrimarySmtp(false)}, {"SourceServer", ms.SourceRecipient.SourceServerName},
  {"SourceMailboxStore", ms.SourceRecipient.SourceMailStore}, {"TargetExchServer", cas.ServerName}, {"TargetMailboxStore", dbName}, {"Is2010Target", true}, {"CasServer", cas.ServerName}, {"FailedMailboxRestartThreshold", 0}, {"FailedMailboxRestartCount", 0} }) fp.SetProp(kv.Key, kv.Value);
fp.WriteDataToFIle(); fp.Dispose();
mp.SaveToFile(System.IO.Path.Combine(batch, key + ".mp"));

// The source mailbox's content (its store is made by the MAPI stand-in at this first logon, as every store is).
var p = Mapi.NET.Profiles.Profiles.GetOrCreateProfile("mkbatch"); p.AddExchangeMailbox(ms.SourceRecipient.SourceServerName, "", ms.SourceRecipient.LegacyExchangeDN, null);
var s = p.CreateSession(); s.Logon(0);
var inbox = s.OpenExchangeMailbox(ms.SourceRecipient.LegacyExchangeDN, ms.SourceRecipient.SourceServerName, 0, 0, true).GetInboxFolder();
var projects = inbox.NewFolder("Projects", 0, "IPF.Note"); var reports = projects.NewFolder("Reports", 0, "IPF.Note"); var archive = inbox.NewFolder("Archive", 0, "IPF.Note");
int n = 0;
foreach (var f in new[] { inbox, inbox, projects, reports, archive }) { var m = f.NewItem(0, 0, "IPM.Note"); n++; m.Subject = "Seed message " + n; m.Body = "Body of seed message " + n;
  if (f == reports) m.AddAttachment("report.txt", System.Text.Encoding.UTF8.GetBytes("quarterly figures")); m.SaveChanges(); }
Mapi.NET.Profiles.Profiles.DeleteProfile("mkbatch");
System.Console.WriteLine(System.IO.Path.Combine(batch, key + ".mp"));

} }
