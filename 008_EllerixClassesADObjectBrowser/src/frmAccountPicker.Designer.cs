using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.DirectoryServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Ellerix.Classes.ADObjectBrowser
{
    public partial class frmAccountPicker : global::ComponentFactory.Krypton.Toolkit.KryptonForm
    {

        private void LoadContents(bool AppendToPrevious = false, string AdditonalFilter = "", string LoadFromDN = "", TriState IncludeSubcontainers = TriState.UseDefault)
        {
            var prevCursor = Cursor.Current;
            try
            {
                Cursor.Current = Cursors.WaitCursor;
                string ThisFilter = _types[_PublicItems.AdditionalFilter];
                bool PutParentheses = !ThisFilter.StartsWith("(");
                if (!string.IsNullOrEmpty(txtFilter.Text))
                {
                    bool PutParentheses2 = !txtFilter.Text.StartsWith("(");
                    bool PutParentheses3 = !AdditonalFilter.StartsWith("(");
                    _dss.Filter = $"(&{Interaction.IIf(PutParentheses, "(", "")}{_types[""]}{Interaction.IIf(PutParentheses, ")", "")}{Interaction.IIf(PutParentheses2, "(", "")}{txtFilter.Text}{Interaction.IIf(PutParentheses2, ")", "")}{Interaction.IIf(string.IsNullOrEmpty(AdditonalFilter),"",$"{Interaction.IIf(PutParentheses3,"(","")}{AdditonalFilter}{Interaction.IIf(PutParentheses3,")","")}")})";
                }
                else if (string.IsNullOrEmpty(AdditonalFilter))
                {
                    _dss.Filter = ThisFilter;
                }
                else
                {
                    bool PutParentheses2 = !AdditonalFilter.StartsWith("(");
                    _dss.Filter = $"(&{Interaction.IIf(PutParentheses, "(", "")}{_types[""]}{Interaction.IIf(PutParentheses, ")", "")}{Interaction.IIf(PutParentheses2, "(", "")}{AdditonalFilter}{Interaction.IIf(PutParentheses2, ")", "")})";
                }
                if (!string.IsNullOrEmpty(LoadFromDN))
                {
                    _dss.SearchRoot = CloneDirEntry(_dse, LoadFromDN);
                }
                else
                {
                    _dss.SearchRoot = AdTree.SelectedEntry;
                }
                _dss.PropertiesToLoad.Clear();
                _dss.PropertiesToLoad.AddRange(PropsToRetrieve().Split(','));
                if (AdTree.DirectoryIs55)
                {
                    if (!_dss.PropertiesToLoad.Contains("hide-from-address-book")) { _dss.PropertiesToLoad.Add("hide-from-address-book"); }
                    if (!_dss.PropertiesToLoad.Contains("is-deleted")) { _dss.PropertiesToLoad.Add("is-deleted"); }
                    if (!_dss.PropertiesToLoad.Contains("home-mdb")) { _dss.PropertiesToLoad.Add("home-mdb"); }
                    if (!_dss.PropertiesToLoad.Contains("target-address")) { _dss.PropertiesToLoad.Add("target-address"); }
                    if (!_dss.PropertiesToLoad.Contains("uid")) { _dss.PropertiesToLoad.Add("uid"); }
                }
                else
                {
                    if (!_dss.PropertiesToLoad.Contains("objectGuid")) { _dss.PropertiesToLoad.Add("objectGuid"); }
                    if (!_dss.PropertiesToLoad.Contains("mailnickname")) { _dss.PropertiesToLoad.Add("mailnickname"); }
                    if (!_dss.PropertiesToLoad.Contains("msexchhomeservername")) { _dss.PropertiesToLoad.Add("msexchhomeservername"); }
                    if (!_dss.PropertiesToLoad.Contains("targetaddress")) { _dss.PropertiesToLoad.Add("targetaddress"); }
                    if (!_dss.PropertiesToLoad.Contains("useraccountcontrol")) { _dss.PropertiesToLoad.Add("useraccountcontrol"); }
                    if (!_dss.PropertiesToLoad.Contains("msExchHideFromAddressLists")) { _dss.PropertiesToLoad.Add("msExchHideFromAddressLists"); }
                }
                if (!_dss.PropertiesToLoad.Contains("distinguishedName")) { _dss.PropertiesToLoad.Add("distinguishedName"); }
                if (!_dss.PropertiesToLoad.Contains("objectclass")) { _dss.PropertiesToLoad.Add("objectclass"); }
                foreach (string PropName in CollectedProps)
                {
                    if (!_dss.PropertiesToLoad.Contains(PropName)) { _dss.PropertiesToLoad.Add(PropName); }
                }
                _dss.SearchRoot.RefreshCache(new ArrayList(_dss.PropertiesToLoad).ToArray(typeof(string)).Cast<string>().ToArray());
                Text = "Directory Object Browser - " + _dss.SearchRoot.Properties["distinguishedname"].Value;
                if ((AppendToPrevious ? false : true))
                {
                    dsMain.Rows.Clear();
                    _loadedObjectTypes.Clear();
                    dsCollectedProps.Rows.Clear();
                    collectedPropMap.Clear();
                }
                if (_dss.SearchRoot.SchemaClassName.ToLower() == "group" || _dss.SearchRoot.SchemaClassName.ToLower() == "groupofnames")
                {
                    if (chkGroupsAsContainers.Checked && _dss.SearchRoot.Properties["member"].Count > 0)
                    {
                        object membersObj;
                        if (IncludeSubcontainers == TriState.UseDefault)
                        {
                            if (chkSubcontainers.Checked)
                            {
                                membersObj = ExpandGroup(_dss.SearchRoot);
                            }
                            else
                            {
                                membersObj = _dss.SearchRoot.Properties["member"].Value;
                                if (!(membersObj is Array)) { membersObj = new[] { Conversions.ToString(membersObj) }; }
                            }
                        }
                        else if (IncludeSubcontainers == TriState.True)
                        {
                            membersObj = ExpandGroup(_dss.SearchRoot);
                        }
                        else
                        {
                            membersObj = _dss.SearchRoot.Properties["member"].Value;
                            if (!(membersObj is Array)) { membersObj = new[] { Conversions.ToString(membersObj) }; }
                        }
                        var originalSearchRoot = _dss.SearchRoot;
                        foreach (string member in (IEnumerable)membersObj)
                        {
                            DirectoryEntry deMember = CloneDirEntry(_dse, member);
                            try
                            {
                                string className = deMember.SchemaClassName;
                                _dss.SearchRoot = deMember;
                                _dss.SearchScope = SearchScope.Base;
                                LoadContentsFromSearch();
                            }
                            catch (Exception)
                            {
                            }
                        }
                        _dss.SearchRoot = originalSearchRoot;
                        statMain.Text = "Total objects: " + Conversions.ToString(dsMain.Rows.Count) + " | Total Selected Objects: " + Conversions.ToString(gridMain.Selected.Rows.Count);
                        return;
                    }
                }
                if (IncludeSubcontainers == TriState.UseDefault)
                {
                    if (chkSubcontainers.Checked)
                    {
                        _dss.SearchScope = SearchScope.Subtree;
                    }
                    else
                    {
                        _dss.SearchScope = SearchScope.OneLevel;
                    }
                }
                else if (IncludeSubcontainers == TriState.True)
                {
                    _dss.SearchScope = SearchScope.Subtree;
                }
                else
                {
                    _dss.SearchScope = SearchScope.OneLevel;
                }
                try
                {
                    LoadContentsFromSearch();
                }
                catch (System.ArgumentException ex)
                {
                    try
                    {
                        File.AppendAllText(My.MyProject.Application.Info.DirectoryPath + @"\UnhandledExceptions.txt", $"{DateTime.Now.ToString("s")}:: {Process.GetCurrentProcess().ProcessName} - {ex.Message}\r\n{Strings.Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text)}\r\n\r\n");
                    }
                    catch (Exception)
                    {
                    }
                    txtFilter.Clear();
                }
                catch (Exception ex)
                {
                    txtFilter.Clear();
                    try
                    {
                        File.AppendAllText(My.MyProject.Application.Info.DirectoryPath + @"\UnhandledExceptions.txt", $"{DateTime.Now.ToString("s")}:: {Process.GetCurrentProcess().ProcessName} - {ex.Message}\r\n{Strings.Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text)}\r\n\r\n");
                    }
                    catch (Exception)
                    {
                    }
                }
            }
            finally
            {
                Cursor.Current = prevCursor;
                gridMain.Enabled = true;
                grpTasks.Enabled = true;
                progressSubcontainers.Hide();
                btnCancelSubcontainerLoad.Hide();
            }
            statMain.Text = "Total objects: " + Conversions.ToString(dsMain.Rows.Count) + " | Total Selected Objects: " + Conversions.ToString(gridMain.Selected.Rows.Count);
        }

        private static DirectoryEntry CloneDirEntry(DirectoryEntry source, string NewPath = "")
        {
            DirectoryEntry entry = new DirectoryEntry();
            if (string.IsNullOrEmpty(NewPath))
            {
                entry.Path = source.Path;
            }
            else if (NewPath.StartsWith("LDAP://"))
            {
                entry.Path = NewPath;
            }
            else
            {
                entry.Path = string.Join("/", source.Path.Split('/'), 0, 3) + "/" + NewPath;
            }
            entry.AuthenticationType = source.AuthenticationType;
            entry.GetType().GetField("credentials", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).SetValue(entry, source.GetType().GetField("credentials", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(source));
            return entry;
        }

        private string[] ExpandGroup(DirectoryEntry group)
        {
            List<string> Output = new List<string>();
            object MembersObj = group.Properties["member"].Value;
            if (MembersObj is null)
            {
                return new string[0];
            }
            if (!(MembersObj is Array)) { MembersObj = new string[] { Conversions.ToString(MembersObj) }; }
            foreach (string member in (IEnumerable)MembersObj)
            {
                Output.Add(member);
                using (DirectoryEntry entry = CloneDirEntry(_dse, member))
                {
                    try
                    {
                        // If it's a group, expand it's members too!
                        if (entry.SchemaClassName.Equals("group", StringComparison.OrdinalIgnoreCase) || entry.SchemaClassName.Equals("groupofnames", StringComparison.OrdinalIgnoreCase))
                        {
                            Output.AddRange(ExpandGroup(entry));
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
            }
            return Output.ToArray();
        }
    }
}
