// Stand-in for the PowerShell language engine: parses and runs the small script subset the suite sends (commands, pipes, variables, if/foreach/switch, simple expressions).
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Management.Automation.Runspaces;
using System.Text;
using System.Text.RegularExpressions;

namespace System.Management.Automation
{
    internal sealed class ScriptBlockValue
    {
        internal readonly List<Stmt> Body; internal readonly string Text;
        internal ScriptBlockValue(List<Stmt> body, string text) { Body = body; Text = text; }
        public override string ToString() => Text;
    }

    internal abstract class Stmt { internal abstract void Exec(Interpreter ip, List<object> output); }
    internal abstract class Expr { internal abstract object Eval(Interpreter ip); }

    internal sealed class Arg { internal string Name; internal Expr Value; internal bool Splat; }

    internal sealed class Element { internal string Command; internal List<Arg> Args; internal Expr Expr; }

    internal sealed class PipelineStmt : Stmt
    {
        internal readonly List<Element> Elements = new List<Element>();
        internal override void Exec(Interpreter ip, List<object> output)
        {
            List<object> items = null;
            foreach (var e in Elements)
            {
                if (e.Expr != null) { items = new List<object>(); Interpreter.Unroll(e.Expr.Eval(ip), items); }
                else items = ip.Invoke(e, items ?? new List<object>(), items == null);
            }
            output.AddRange(items);
        }
    }

    internal sealed class AssignStmt : Stmt
    {
        internal Expr Target; internal Stmt Value; internal bool Plus;
        internal override void Exec(Interpreter ip, List<object> output)
        {
            var pl = Value as PipelineStmt; object value;
            if (pl != null && pl.Elements.Count == 1 && pl.Elements[0].Expr != null) value = pl.Elements[0].Expr.Eval(ip);
            else { var v = new List<object>(); Value.Exec(ip, v); value = Interpreter.Collapse(v); }
            if (Plus) value = Interpreter.Add(Target.Eval(ip), value);
            switch (Target)
            {
                case VarExpr ve: ip.SetVar(ve.Name, value); break;
                case IndexExpr ie:
                    var t = Interpreter.Base(ie.Target.Eval(ip)); var k = Interpreter.Base(ie.Index.Eval(ip));
                    if (t is IDictionary d) d[k] = value; else if (t is IList l) l[Convert.ToInt32(k)] = value;
                    break;
                case MemberExpr me: Interpreter.SetMember(me.Target.Eval(ip), me.Name, value); break;
            }
        }
    }

    internal sealed class IfStmt : Stmt
    {
        internal readonly List<(Stmt cond, List<Stmt> body)> Branches = new List<(Stmt, List<Stmt>)>();
        internal List<Stmt> Else;
        internal override void Exec(Interpreter ip, List<object> output)
        {
            foreach (var (cond, body) in Branches)
            {
                var c = new List<object>(); cond.Exec(ip, c);
                if (Interpreter.IsTrue(Interpreter.Collapse(c))) { ip.ExecBlock(body, output); return; }
            }
            if (Else != null) ip.ExecBlock(Else, output);
        }
    }

    internal sealed class ForeachStmt : Stmt
    {
        internal string Var; internal Stmt Source; internal List<Stmt> Body;
        internal override void Exec(Interpreter ip, List<object> output)
        {
            var items = new List<object>(); Source.Exec(ip, items);
            // Any non-return Flow raised in the body is swallowed per item, so the loop carries on
            // with the next item. PowerShell's break would leave the whole foreach, but here it
            // acts like continue.
            foreach (var i in items) { ip.SetVar(Var, i); try { ip.ExecBlock(Body, output); } catch (Flow f) when (!f.Return) { } }
        }
    }

    internal sealed class FlowStmt : Stmt
    {
        internal string Kind; internal Stmt Value;
        internal override void Exec(Interpreter ip, List<object> output)
        {
            var v = new List<object>(); Value?.Exec(ip, v);
            // A throw with no value gives an empty message here, because Collapse yields null and
            // Text turns that into "". PowerShell reports ScriptHalted instead.
            if (Kind == "throw") throw new ScriptStop(new RuntimeException(Interpreter.Text(Interpreter.Collapse(v))));
            output.AddRange(v); throw new Flow(Kind == "return");
        }
    }

    internal sealed class FunctionStmt : Stmt
    {
        internal string Name, Text; internal List<Stmt> Body; internal readonly List<(string name, string type, Expr def)> Params = new List<(string, string, Expr)>();
        internal override void Exec(Interpreter ip, List<object> output) { lock (ip.Rs.Functions) ip.Rs.Functions[Name] = this; }
        internal object Call(Invocation inv)
        {
            var ip = inv.Ip; var o = new List<object>(); Dictionary<string, object> saved;
            lock (ip.Rs.Variables) saved = new Dictionary<string, object>(ip.Rs.Variables, StringComparer.OrdinalIgnoreCase);
            try
            {
                for (var k = 0; k < Params.Count; k++)
                {
                    var (n, type, def) = Params[k];
                    var v = inv.Has(n) || k < inv.Positional.Count ? inv.Get(n, k) : def?.Eval(ip);
                    ip.SetVar(n, type == null ? v : new CastExpr { Type = type, E = new ConstExpr { V = v } }.Eval(ip));
                }
                ip.ExecBlock(Body, o);
            }
            catch (Flow f) when (f.Return) { }
            finally { lock (ip.Rs.Variables) { ip.Rs.Variables.Clear(); foreach (var kv in saved) ip.Rs.Variables[kv.Key] = kv.Value; } }
            return o;
        }
    }

    internal sealed class SwitchStmt : Stmt
    {
        internal Stmt Value; internal bool Wildcard; internal readonly List<(Expr match, List<Stmt> body)> Cases = new List<(Expr, List<Stmt>)>(); internal List<Stmt> Default;
        /// <summary>
        /// No Flow is caught here, so a break inside a case escapes the whole switch to the
        /// enclosing loop or command. In PowerShell, break ends only the switch and continue moves
        /// on to the next input item.
        /// </summary>
        internal override void Exec(Interpreter ip, List<object> output)
        {
            var items = new List<object>(); Value.Exec(ip, items);
            foreach (var i in items)
            {
                bool hit = false;
                foreach (var (match, body) in Cases)
                    if (Interpreter.Compare(Wildcard ? "like" : "eq", i, match.Eval(ip)) is bool b && b) { hit = true; ip.WithItem(i, () => ip.ExecBlock(body, output)); }
                if (!hit && Default != null) ip.WithItem(i, () => ip.ExecBlock(Default, output));
            }
        }
    }

    internal sealed class ConstExpr : Expr { internal object V; internal override object Eval(Interpreter ip) => V; }
    internal sealed class VarExpr : Expr { internal string Name; internal override object Eval(Interpreter ip) => ip.GetVar(Name); }
    internal sealed class BarewordExpr : Expr { internal string Name; internal override object Eval(Interpreter ip) => ip.FilterObject != null ? Interpreter.GetMember(ip.FilterObject, Name) : Name; }
    internal sealed class MemberExpr : Expr { internal Expr Target; internal string Name; internal override object Eval(Interpreter ip) => Interpreter.GetMember(Target.Eval(ip), Name); }
    internal sealed class MethodExpr : Expr { internal Expr Target; internal string Name; internal List<Expr> Args; internal override object Eval(Interpreter ip) => Interpreter.CallMethod(Target.Eval(ip), Name, Args.Select(a => Interpreter.Base(a.Eval(ip))).ToArray()); }
    internal sealed class StaticExpr : Expr
    {
        internal string Type, Name; internal List<Expr> Args;
        internal override object Eval(Interpreter ip)
        {
            var t = Interpreter.FindType(Type);
            if (Args != null) return Interpreter.CallMethod(null, Name, Args.Select(a => Interpreter.Base(a.Eval(ip))).ToArray(), t);
            const Reflection.BindingFlags f = Reflection.BindingFlags.Public | Reflection.BindingFlags.Static | Reflection.BindingFlags.IgnoreCase;
            var p = t.GetProperty(Name, f);
            return p != null ? p.GetValue(null) : t.GetField(Name, f)?.GetValue(null);
        }
    }
    internal sealed class IndexExpr : Expr
    {
        internal Expr Target, Index;
        internal override object Eval(Interpreter ip)
        {
            var t = Interpreter.Base(Target.Eval(ip)); var k = Interpreter.Base(Index.Eval(ip));
            if (t is IDictionary d) return d[k];
            if (t is IList l) { var i = Convert.ToInt32(k); if (i < 0) i += l.Count; return i >= 0 && i < l.Count ? l[i] : null; }
            return null;
        }
    }
    internal sealed class CastExpr : Expr
    {
        internal string Type; internal Expr E;
        internal override object Eval(Interpreter ip)
        {
            var v = Interpreter.Base(E.Eval(ip));
            switch (Type)
            {
                case "guid": return Guid.Parse(Interpreter.Text(v));
                case "string": return Interpreter.Text(v);
                case "int": return Convert.ToInt32(v, CultureInfo.InvariantCulture);
                case "bool": return Interpreter.IsTrue(v);
                // A value that is not a dictionary gives an empty object here. PowerShell's
                // [pscustomobject] cast of such a value wraps the value itself.
                case "pscustomobject":
                    var o = new PSObject();
                    if (v is IDictionary d) foreach (DictionaryEntry de in d) o.Note(de.Key.ToString(), de.Value);
                    return o;
            }
            // Only the five type names above are known, so any other cast throws, even for types
            // PowerShell resolves.
            throw new RuntimeException($"Unable to find type [{Type}].");
        }
    }
    internal sealed class NotExpr : Expr { internal Expr E; internal override object Eval(Interpreter ip) => !Interpreter.IsTrue(E.Eval(ip)); }
    internal sealed class ArrayExpr : Expr { internal List<Expr> Items; internal override object Eval(Interpreter ip) => Items.Select(i => i.Eval(ip)).ToArray(); }
    internal sealed class SubExpr : Expr
    {
        internal List<Stmt> Body; internal bool ForceArray;
        internal override object Eval(Interpreter ip)
        {
            var o = new List<object>(); ip.ExecBlock(Body, o);
            return ForceArray ? o.ToArray() : Interpreter.Collapse(o);
        }
    }
    internal sealed class HashExpr : Expr
    {
        internal readonly List<(string key, Stmt value)> Entries = new List<(string, Stmt)>();
        internal override object Eval(Interpreter ip)
        {
            var h = new Hashtable(StringComparer.OrdinalIgnoreCase);
            // A repeated key silently overwrites the earlier value, case-insensitively, whereas
            // PowerShell rejects duplicate keys in a hashtable literal.
            foreach (var (k, v) in Entries) { var o = new List<object>(); v.Exec(ip, o); h[k] = Interpreter.Collapse(o); }
            return h;
        }
    }
    internal sealed class BlockExpr : Expr { internal ScriptBlockValue Block; internal override object Eval(Interpreter ip) => Block; }
    internal sealed class StringExpr : Expr
    {
        internal List<object> Parts;
        internal override object Eval(Interpreter ip) => string.Concat(Parts.Select(p => p is Expr e ? Interpreter.Text(e.Eval(ip)) : (string)p));
    }
    internal sealed class BinExpr : Expr
    {
        internal string Op; internal Expr L, R;
        internal override object Eval(Interpreter ip)
        {
            if (Op == "and") return Interpreter.IsTrue(L.Eval(ip)) && Interpreter.IsTrue(R.Eval(ip));
            if (Op == "or") return Interpreter.IsTrue(L.Eval(ip)) || Interpreter.IsTrue(R.Eval(ip));
            if (Op == "+") return Interpreter.Add(L.Eval(ip), R.Eval(ip));
            return Interpreter.Compare(Op, L.Eval(ip), R.Eval(ip));
        }
    }

    internal sealed class Invocation
    {
        internal readonly Dictionary<string, object> Named = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        internal readonly List<object> Positional = new List<object>();
        internal List<object> Input; internal bool First; internal string Name; internal Interpreter Ip;
        internal bool Has(string name) => Key(name) != null;
        /// <summary>
        /// A supplied abbreviation must be at least two characters long, and the first supplied key
        /// that prefixes the name wins. PowerShell also accepts one-letter prefixes and reports an
        /// ambiguous prefix as an error.
        /// </summary>
        private string Key(string name) => Named.ContainsKey(name) ? name
            : Named.Keys.FirstOrDefault(k => k.Length > 1 && name.StartsWith(k, StringComparison.OrdinalIgnoreCase));
        internal object Get(string name, int position = -1)
        {
            var k = Key(name);
            if (k != null) return Interpreter.Base(Named[k]);
            return position >= 0 && position < Positional.Count ? Interpreter.Base(Positional[position]) : null;
        }
        internal string Str(string name, int position = -1) { var v = Get(name, position); return v == null ? null : Interpreter.Text(v); }
        internal bool Switch(string name) => Has(name) && Interpreter.IsTrue(Get(name));
    }

    internal sealed partial class Interpreter
    {
        internal readonly Runspace Rs; internal readonly PSDataStreams Streams;
        internal object FilterObject;
        private readonly Stack<object> _items = new Stack<object>();
        private string _line = "";

        internal Interpreter(Runspace rs, PSDataStreams streams) { Rs = rs; Streams = streams; }

        internal List<object> RunCommands(List<Command> commands)
        {
            var output = new List<object>();
            var p = new PipelineStmt();
            foreach (var c in commands)
            {
                if (c.IsScript) { _line = c.CommandText; try { ExecBlock(Parse(c.CommandText), output); } catch (Flow) { } continue; }
                _line = c.CommandText;
                p.Elements.Add(new Element
                {
                    Command = c.CommandText,
                    Args = c.Parameters.Select(a => new Arg { Name = a.Name, Value = new ConstExpr { V = a.Value } }).ToList()
                });
            }
            if (p.Elements.Count > 0) ExecBlock(new List<Stmt> { p }, output);
            return output;
        }

        internal void ExecBlock(List<Stmt> body, List<object> output)
        {
            foreach (var s in body)
            {
                try { s.Exec(this, output); }
                catch (ScriptStop) { throw; }
                catch (Exception ex) { WriteError(ex, null); }
            }
        }

        internal void WithItem(object item, Action a) { _items.Push(item); try { a(); } finally { _items.Pop(); } }

        internal List<object> RunBlock(ScriptBlockValue sb, object item)
        {
            var o = new List<object>(); WithItem(item, () => ExecBlock(sb.Body, o)); return o;
        }

        internal object GetVar(string name)
        {
            switch (name.ToLowerInvariant())
            {
                case "true": return true;
                case "false": return false;
                case "null": return null;
                case "_": case "psitem": return _items.Count > 0 ? _items.Peek() : null;
            }
            lock (Rs.Variables) return Rs.Variables.TryGetValue(name, out var v) ? v : null;
        }

        internal void SetVar(string name, object value) { lock (Rs.Variables) Rs.Variables[name] = value; }

        internal void WriteError(Exception ex, string command)
        {
            if (ex is System.Reflection.TargetInvocationException && ex.InnerException != null) ex = ex.InnerException;
            if (Rs.ConnectionInfo != null && !(ex is RuntimeException)) ex = new RemoteException(ex.Message);
            var er = ex is RuntimeException re ? re.ErrorRecord : new ErrorRecord(ex, ex.GetType().Name, ErrorCategory.NotSpecified, null);
            er.InvocationInfo = er.InvocationInfo ?? new InvocationInfo(command ?? "", _line);
            Streams.Error.Add(er);
        }

        internal List<object> Invoke(Element e, List<object> input, bool first)
        {
            var inv = new Invocation { Input = input, First = first, Name = e.Command, Ip = this };
            foreach (var a in e.Args)
            {
                var v = a.Value?.Eval(this);
                if (a.Splat)
                {
                    if (Base(v) is IDictionary d) foreach (DictionaryEntry de in d) inv.Named[de.Key.ToString()] = de.Value;
                    else if (Base(v) is IEnumerable en && !(Base(v) is string)) inv.Positional.AddRange(en.Cast<object>());
                }
                else if (a.Name != null) inv.Named[a.Name] = a.Value == null ? true : v;
                else inv.Positional.Add(v);
            }
            var cmd = Commands.Find(Rs, e.Command);
            if (cmd == null)
                throw new CommandNotFoundException($"The term '{e.Command}' is not recognized as the name of a cmdlet, function, script file, or operable program. Check the spelling of the name, or if a path was included, verify that the path is correct and try again.");
            var output = new List<object>();
            try { Unroll(cmd(inv), output); }
            catch (Exception ex) when (!(ex is ScriptStop))
            {
                var ea = inv.Str("ErrorAction") ?? "";
                if (ea.Equals("Stop", StringComparison.OrdinalIgnoreCase)) throw new ScriptStop(ex);
                if (!ea.Equals("SilentlyContinue", StringComparison.OrdinalIgnoreCase) && !ea.Equals("Ignore", StringComparison.OrdinalIgnoreCase))
                    WriteError(ex, e.Command);
            }
            return output;
        }

        // ---- values ----
        internal static object Base(object o) => o is PSObject p && !(p.BaseObject is PSCustomObject) ? p.BaseObject : o;

        internal static void Unroll(object v, List<object> into)
        {
            var b = Base(v);
            if (b is IEnumerable e && !(b is string) && !(b is IDictionary)) foreach (var i in e) into.Add(i);
            else if (v != null) into.Add(v);
        }

        internal static object Collapse(List<object> o) => o.Count == 0 ? null : o.Count == 1 ? o[0] : o.ToArray();

        internal static string Text(object o)
        {
            o = Base(o);
            if (o is IEnumerable e && !(o is string) && !(o is IDictionary)) return string.Join(" ", e.Cast<object>().Select(Text));
            return o is bool b ? (b ? "True" : "False") : Convert.ToString(o, CultureInfo.InvariantCulture) ?? "";
        }

        internal static bool IsTrue(object o)
        {
            o = Base(o);
            switch (o)
            {
                case null: return false;
                case bool b: return b;
                case string s: return s.Length > 0;
                case PSObject _: return true;
                case IDictionary _: return true;
                case IEnumerable e:
                    var l = e.Cast<object>().Take(2).ToList();
                    return l.Count > 1 || (l.Count == 1 && IsTrue(l[0]));
                default:
                    return !(o is IConvertible c) || o is char || o is DateTime || c.ToDouble(CultureInfo.InvariantCulture) != 0;
            }
        }

        internal static object GetMember(object o, string name)
        {
            if (o == null) return null;
            if (o is PSObject p)
            {
                if (p.BaseObject is IDictionary pd && pd.Contains(name)) return pd[name];
                return p.Properties[name]?.Value;
            }
            if (o is IDictionary d)
            {
                var key = d.Keys.Cast<object>().FirstOrDefault(k => string.Equals(k?.ToString(), name, StringComparison.OrdinalIgnoreCase));
                if (key != null) return d[key];
            }
            var prop = o.GetType().GetProperty(name, Reflection.BindingFlags.Public | Reflection.BindingFlags.Instance | Reflection.BindingFlags.IgnoreCase);
            if (prop != null && prop.GetIndexParameters().Length == 0) return prop.GetValue(o);
            if (o is Array a && name.Equals("Count", StringComparison.OrdinalIgnoreCase)) return a.Length;
            if (o is IEnumerable e && !(o is string))
            {
                var r = new List<object>();
                foreach (var i in e) Unroll(GetMember(i, name), r);
                return Collapse(r);
            }
            return null;
        }

        internal static object CallMethod(object o, string name, object[] args, Type type = null)
        {
            var t = type != null ? null : Base(o) ?? throw new RuntimeException("You cannot call a method on a null-valued expression.");
            var m = (type ?? t.GetType()).GetMethods(Reflection.BindingFlags.Public | (type != null ? Reflection.BindingFlags.Static : Reflection.BindingFlags.Instance))
                .Where(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase) && x.GetParameters().Length == args.Length)
                .OrderBy(x => x.GetParameters().Count(p => !(args[p.Position] == null ? !p.ParameterType.IsValueType : p.ParameterType.IsInstanceOfType(args[p.Position]))))
                .FirstOrDefault() ?? throw new RuntimeException($"Cannot find an overload for \"{name}\" and the argument count: \"{args.Length}\".");
            return m.Invoke(t, m.GetParameters().Select(p => ConvertArg(args[p.Position], p.ParameterType)).ToArray());
        }

        private static object ConvertArg(object a, Type t) => a == null || t.IsInstanceOfType(a) ? a : t == typeof(string) ? Text(a)
            : a is IConvertible && typeof(IConvertible).IsAssignableFrom(t) && !t.IsEnum ? Convert.ChangeType(a, t, CultureInfo.InvariantCulture) : a;

        internal static Type FindType(string name)
        {
            var g = name.IndexOf('[');
            if (g > 0 && name.EndsWith("]"))
            {
                var args = name.Substring(g + 1, name.Length - g - 2).Split(',').Select(a => FindType(a.Trim())).ToArray();
                return FindType(name.Substring(0, g) + "`" + args.Length).MakeGenericType(args);
            }
            // Names resolve only as full type names or with a System. prefix, ignoring case.
            // PowerShell accelerators such as int or hashtable therefore find no type here and
            // throw.
            return AppDomain.CurrentDomain.GetAssemblies().Select(a => a.GetType(name, false, true) ?? a.GetType("System." + name, false, true)).FirstOrDefault(t => t != null)
                ?? throw new RuntimeException($"Unable to find type [{name}].");
        }

        internal static object Add(object l, object r)
        {
            l = Base(l); var rb = Base(r);
            if (l == null) return r;
            if (l is string s) return s + Text(r);
            if (l is IEnumerable e && !(l is IDictionary))
            {
                var list = e.Cast<object>().ToList();
                if (rb is IEnumerable re && !(rb is string) && !(rb is IDictionary)) list.AddRange(re.Cast<object>()); else list.Add(r);
                return list.ToArray();
            }
            // Two hashtables reach this conversion and throw, since Hashtable is not IConvertible,
            // whereas PowerShell merges them into a new hashtable.
            var d = Convert.ToDouble(l, CultureInfo.InvariantCulture) + Convert.ToDouble(rb, CultureInfo.InvariantCulture);
            return l is double || rb is double || d != Math.Floor(d) ? d : d >= int.MinValue && d <= int.MaxValue && !(l is long) ? (object)(int)d : (long)d;
        }

        internal static void SetMember(object o, string name, object value)
        {
            if (o is PSObject p && p.BaseObject is PSCustomObject) { var pi = p.Properties[name]; if (pi != null) pi.Value = value; else p.Note(name, value); }
            else if (Base(o) is IDictionary d) d[name] = value;
            else Base(o)?.GetType().GetProperty(name, Reflection.BindingFlags.Public | Reflection.BindingFlags.Instance | Reflection.BindingFlags.IgnoreCase)?.SetValue(Base(o), value);
        }

        internal static object Compare(string op, object l, object r)
        {
            l = Base(l); r = Base(r);
            bool neg = op.StartsWith("not") && op != "not";
            var core = neg ? op.Substring(3) : op;
            if (core == "contains" || core == "in")
            {
                var (coll, item) = core == "contains" ? (l, r) : (r, l);
                var items = coll is IEnumerable e && !(coll is string) ? e.Cast<object>() : new[] { coll };
                return items.Any(i => Match1("eq", Base(i), item)) != neg;
            }
            if (l is IEnumerable le && !(l is string) && !(l is IDictionary))
                return le.Cast<object>().Where(i => Match1(core, Base(i), r) != neg).ToArray();
            return Match1(core, l, r) != neg;
        }

        private static bool Match1(string op, object l, object r)
        {
            switch (op)
            {
                // Only * and ? act as wildcards here, and a bracketed set such as [a-c] is matched
                // literally, unlike PowerShell's -like.
                case "like":
                    return Regex.IsMatch(Text(l), "^" + Regex.Escape(Text(r)).Replace(@"\*", ".*").Replace(@"\?", ".") + "$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
                // A successful match leaves no captures in $Matches, unlike PowerShell's -match.
                case "match": return Regex.IsMatch(Text(l), Text(r), RegexOptions.IgnoreCase);
            }
            int c;
            if (l == null || r == null) c = l == null && r == null ? 0 : (l == null ? -1 : 1);
            else if (l is bool lb) c = lb.CompareTo(IsTrue(r));
            else if (!(l is string) && l is IConvertible && double.TryParse(Text(r), NumberStyles.Any, CultureInfo.InvariantCulture, out var rd) && !(l is DateTime))
                c = Convert.ToDouble(l, CultureInfo.InvariantCulture).CompareTo(rd);
            else c = string.Compare(Text(l), Text(r), StringComparison.OrdinalIgnoreCase);
            switch (op)
            {
                case "eq": return c == 0;
                case "ne": return c != 0;
                case "gt": return c > 0;
                case "ge": return c >= 0;
                case "lt": return c < 0;
                case "le": return c <= 0;
            }
            // Any other operator throws, so an operator reaching here as ceq or clike fails,
            // though PowerShell supports those case-sensitive forms.
            throw new RuntimeException($"The operator '-{op}' is not supported.");
        }
    }

    internal class ScriptStop : Exception { internal ScriptStop(Exception inner) : base(inner?.Message, inner) { } }
    internal sealed class Flow : ScriptStop { internal readonly bool Return; internal Flow(bool ret) : base(null) { Return = ret; } }
}
