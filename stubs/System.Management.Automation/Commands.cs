// Stand-in for PowerShell's built-in commands: the core cmdlets the suite's scripts use, and the command table lookup.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Management.Automation.Runspaces;
using System.Net;

namespace System.Management.Automation
{
    internal static class Commands
    {
        /// <summary>
        /// Import-Module only records module names and loads nothing, and ConvertTo-SecureString
        /// takes any string as plain text without -AsPlainText or -Force, whereas PowerShell loads
        /// the module and otherwise expects an encrypted standard string.
        /// </summary>
        private static readonly Dictionary<string, Func<Invocation, object>> Builtin = new Dictionary<string, Func<Invocation, object>>(StringComparer.OrdinalIgnoreCase)
        {
            ["Where-Object"] = Where, ["?"] = Where, ["where"] = Where,
            ["Select-Object"] = Select, ["select"] = Select,
            ["ForEach-Object"] = ForEach, ["%"] = ForEach, ["foreach"] = ForEach,
            ["Get-Variable"] = i => i.Ip.Rs.Variables.Where(v => i.Get("Name", 0) == null || v.Key.Equals(i.Str("Name", 0), StringComparison.OrdinalIgnoreCase)).Select(v => new PSVariable(v.Key, v.Value)).ToList(),
            ["Set-Variable"] = i => { i.Ip.SetVar(i.Str("Name", 0), i.Get("Value", 1)); return null; },
            ["Remove-Variable"] = RemoveVariable,
            ["Get-Module"] = i => i.Ip.Rs.Modules.Select(m => new PSModuleInfo(Path.GetFileNameWithoutExtension(m.Replace('\\', '/')))).ToList(),
            ["Import-Module"] = i => { foreach (var m in Many(i.Get("Name", 0))) i.Ip.Rs.Modules.Add(m.ToString()); return null; },
            ["Set-ExecutionPolicy"] = i => { i.Ip.Rs.InitialSessionState.ExecutionPolicy = (Microsoft.PowerShell.ExecutionPolicy)Enum.Parse(typeof(Microsoft.PowerShell.ExecutionPolicy), i.Str("ExecutionPolicy", 0), true); return null; },
            ["Add-Member"] = AddMember,
            ["New-Object"] = i => new[] { Activator.CreateInstance(Interpreter.FindType(i.Str("TypeName", 0)), Many(i.Get("ArgumentList", 1)).ToArray()) },
            ["ConvertTo-SecureString"] = i => new NetworkCredential("", i.Str("String", 0)).SecurePassword,
            ["Get-Command"] = GetCommand,
            ["New-PSSessionOption"] = i => { var o = new PSObject(); foreach (var kv in i.Named) o.Note(kv.Key, kv.Value); return o; },
            ["New-PSSession"] = NewPSSession,
            ["Import-PSSession"] = i => { var s = (PSSession)i.Get("Session", 0); i.Ip.Rs.Exchange = s.Org; i.Ip.Rs.ExchangeCommands = Names(i.Get("CommandName")); return null; },
            ["Remove-PSSession"] = i => { if (i.Ip.Rs.Exchange == ((PSSession)i.Get("Session", 0))?.Org) i.Ip.Rs.Exchange = null; return null; },
        };

        internal static Func<Invocation, object> Find(Runspace rs, string name)
        {
            lock (rs.Functions) if (rs.Functions.TryGetValue(name, out var fn)) return fn.Call;
            if (Builtin.TryGetValue(name, out var f)) return f;
            if (rs.Exchange != null && (rs.ExchangeCommands == null || rs.ExchangeCommands.Contains(name)) && Exchange.Cmdlets.TryGetValue(name, out f)) return f;
            if (Exchange.GraphCmdlets.TryGetValue(name, out f)) return f;
            return Exchange.Connectors.TryGetValue(name, out f) ? f : null;
        }

        internal static IEnumerable<object> Many(object v) => v == null ? new object[0] : v is IEnumerable e && !(v is string) ? e.Cast<object>().Select(Interpreter.Base) : new[] { v };

        internal static HashSet<string> Names(object v) => v == null ? null : new HashSet<string>(Many(v).Select(Interpreter.Text), StringComparer.OrdinalIgnoreCase);

        private static IEnumerable<object> Items(Invocation i) => i.First && i.Has("InputObject") ? Many(i.Get("InputObject")) : i.Input;

        /// <summary>
        /// Where-Object takes only a script block here; the real cmdlet's comparison form, with
        /// -Property and operators such as -EQ, is not handled.
        /// </summary>
        private static object Where(Invocation i)
        {
            var sb = (ScriptBlockValue)i.Get("FilterScript", 0);
            return Items(i).Where(o => Interpreter.IsTrue(Interpreter.Collapse(i.Ip.RunBlock(sb, o)))).ToList();
        }

        private static object ForEach(Invocation i)
        {
            var sb = (ScriptBlockValue)i.Get("Process", 0);
            return Items(i).SelectMany(o => i.Ip.RunBlock(sb, o)).ToList();
        }

        private static object Select(Invocation i)
        {
            var items = Items(i);
            if (i.Has("First")) items = items.Take(Convert.ToInt32(i.Get("First")));
            var exp = i.Str("ExpandProperty");
            if (exp != null)
            {
                var r = new List<object>();
                foreach (var o in items)
                {
                    var v = Interpreter.GetMember(o, exp);
                    if (v == null && Interpreter.Base(o) != null && !HasMember(o, exp))
                        throw new RuntimeException($"Property \"{exp}\" cannot be found.");
                    Interpreter.Unroll(v, r);
                }
                return r;
            }
            var props = Many(i.Get("Property", 0)).Select(Interpreter.Text).ToList();
            // With '*', the input objects pass through unchanged, while PowerShell builds new
            // objects that copy every property.
            if (props.Count == 0 || props.Contains("*")) return items.ToList();
            return items.Select(o =>
            {
                var n = new PSObject();
                foreach (var p in props) n.Note(MemberName(o, p), Interpreter.GetMember(o, p));
                return n;
            }).ToList();
        }

        private static bool HasMember(object o, string name) => MemberName(o, name) != null;

        private static string MemberName(object o, string name)
        {
            var p = PSObject.AsPSObject(o).Properties[name];
            return p?.Name ?? (Interpreter.Base(o) is IDictionary d ? d.Keys.Cast<object>().Select(k => k.ToString()).FirstOrDefault(k => k.Equals(name, StringComparison.OrdinalIgnoreCase)) : null) ?? name;
        }

        private static object RemoveVariable(Invocation i)
        {
            // A missing name throws and stops the command here, whereas PowerShell's
            // Remove-Variable writes a non-terminating error and goes on.
            foreach (var n in Many(i.Get("Name", 0)).Select(Interpreter.Text))
                lock (i.Ip.Rs.Variables)
                    if (!i.Ip.Rs.Variables.Remove(n))
                        throw new RuntimeException($"Cannot find a variable with the name '{n}'.");
            return null;
        }

        private static object AddMember(Invocation i)
        {
            foreach (var o in Items(i))
                if (o is PSObject p) p.Note(i.Str("Name", 1), i.Get("Value", 2));
            return i.Switch("PassThru") ? Items(i).ToList() : null;
        }

        private static object GetCommand(Invocation i)
        {
            var name = i.Str("Name", 0);
            var type = i.Str("CommandType", 1);
            FunctionStmt fn; lock (i.Ip.Rs.Functions) i.Ip.Rs.Functions.TryGetValue(name, out fn);
            if (fn != null && (type == null || type.Equals("Function", StringComparison.OrdinalIgnoreCase)))
                return new PSObject().Note("Name", name).Note("CommandType", "Function").Note("Definition", fn.Text);
            if (Find(i.Ip.Rs, name) == null || (type != null && !type.Equals("Cmdlet", StringComparison.OrdinalIgnoreCase)))
                throw new CommandNotFoundException($"The term '{name}' is not recognized as the name of a cmdlet, function, script file, or operable program.");
            return new PSObject().Note("Name", name).Note("CommandType", "Cmdlet").Note("Definition", name);
        }

        private static object NewPSSession(Invocation i)
        {
            var uri = i.Get("ConnectionUri");
            var host = uri != null ? new Uri(uri.ToString()).Host : i.Str("ComputerName", 0);
            try { return new PSSession(Exchange.Connect(host, (PSCredential)i.Get("Credential")), host); }
            catch (Exception ex) when (!(ex is RuntimeException))
            {
                throw new Remoting.PSRemotingTransportException($"Connecting to remote server {host} failed with the following error message : {ex.Message}", ex);
            }
        }
    }
}
