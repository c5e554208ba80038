// Stand-in for the PowerShell parser: turns the script subset the suite sends into statements for the interpreter.
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace System.Management.Automation
{
    internal sealed partial class Interpreter
    {
        /// <summary>
        /// Only these comparison operators, plus -and, -or, -not and '+', are parsed. PowerShell
        /// operators such as -replace, -split, -join, -is, -as, -xor, -band and -bor, along with
        /// '-', '*', '/' and '%', are not recognised here.
        /// </summary>
        private static readonly HashSet<string> Ops = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
            { "eq", "ne", "gt", "ge", "lt", "le", "like", "notlike", "match", "notmatch", "contains", "notcontains", "in", "notin" };

        internal static List<Stmt> Parse(string text) => new Parser(text).Script();
        internal static Expr ParseFilter(string text) => new Parser(text).Filter();

        private sealed class Parser
        {
            private readonly string _s; private int _p;
            internal Parser(string s) { _s = s ?? ""; }

            private char C(int o = 0) => _p + o < _s.Length ? Norm(_s[_p + o]) : '\0';
            private static char Norm(char c) => c == '\u2018' || c == '\u2019' ? '\'' : c == '\u201C' || c == '\u201D' ? '"' : c;
            private Exception Err(string what) => new ParseException($"At line:1 char:{_p + 1}\r\n{what}\r\n+ {_s}");
            private void Expect(char c) { Ws(true); if (C() != c) throw Err($"Missing '{c}'."); _p++; }

            /// <summary>
            /// Only '#' line comments and backtick line continuations are skipped. PowerShell block
            /// comments of the form &lt;# ... #&gt; are not handled and fail to parse here.
            /// </summary>
            private void Ws(bool newlines)
            {
                while (_p < _s.Length)
                {
                    var c = C();
                    if (c == ' ' || c == '\t' || (newlines && (c == '\r' || c == '\n'))) _p++;
                    else if (c == '`' && (C(1) == '\r' || C(1) == '\n')) _p += 2;
                    else if (c == '#') { while (_p < _s.Length && C() != '\n') _p++; }
                    else break;
                }
            }

            private bool AtEnd() { var c = C(); return c == '\0' || c == ';' || c == '\n' || c == '\r' || c == '|' || c == '}' || c == ')'; }

            private bool Keyword(string k)
            {
                if (string.Compare(_s, _p, k, 0, k.Length, StringComparison.OrdinalIgnoreCase) != 0) return false;
                var n = _p + k.Length < _s.Length ? _s[_p + k.Length] : ' ';
                if (char.IsLetterOrDigit(n) || n == '-' || n == '_') return false;
                _p += k.Length; return true;
            }

            internal Expr Filter() { var e = Expression(); Ws(true); if (_p < _s.Length) throw Err($"Unexpected token '{C()}' in filter."); return e; }

            internal List<Stmt> Script() { var b = Block('\0'); if (_p < _s.Length) throw Err($"Unexpected token '{C()}'."); return b; }

            private List<Stmt> Block(char end)
            {
                var list = new List<Stmt>();
                while (true)
                {
                    Ws(true);
                    while (C() == ';') { _p++; Ws(true); }
                    if (_p >= _s.Length || C() == end) break;
                    if (C() == '}' || C() == ')') break;
                    list.Add(Statement());
                }
                return list;
            }

            private List<Stmt> Braced() { Expect('{'); var b = Block('}'); Expect('}'); return b; }
            private Stmt Paren() { Expect('('); Ws(true); var st = Statement(); Expect(')'); return st; }

            /// <summary>
            /// Only if/elseif/else, foreach, switch, function, return, throw and continue are known
            /// keywords. while, for, do, try/catch, break and exit, which PowerShell supports, fall
            /// through and are parsed as command pipelines.
            /// </summary>
            private Stmt Statement()
            {
                Ws(false);
                if (Keyword("if"))
                {
                    var st = new IfStmt();
                    st.Branches.Add((Paren(), Braced()));
                    while (true)
                    {
                        var save = _p; Ws(true);
                        if (Keyword("elseif")) st.Branches.Add((Paren(), Braced()));
                        else if (Keyword("else")) { st.Else = Braced(); break; }
                        else { _p = save; break; }
                    }
                    return st;
                }
                if (Keyword("foreach"))
                {
                    Expect('('); Ws(false);
                    if (C() != '$') throw Err("Missing variable name after foreach.");
                    _p++; var name = Name(); Ws(false);
                    if (!Keyword("in")) throw Err("Missing 'in' after variable in foreach loop.");
                    Ws(false); var src = Statement(); Expect(')');
                    return new ForeachStmt { Var = name, Source = src, Body = Braced() };
                }
                if (Keyword("switch"))
                {
                    Ws(false); var wildcard = Keyword("-wildcard");
                    var st = new SwitchStmt { Wildcard = wildcard, Value = Paren() }; Expect('{');
                    while (true)
                    {
                        Ws(true); while (C() == ';') { _p++; Ws(true); }
                        if (C() == '}') { _p++; break; }
                        if (Keyword("default")) { st.Default = Braced(); continue; }
                        var m = C() == '\'' || C() == '"' || C() == '$' || char.IsDigit(C()) ? Primary() : new ConstExpr { V = Bare() };
                        st.Cases.Add((m, Braced()));
                    }
                    return st;
                }
                if (Keyword("function"))
                {
                    // A function must be written as 'function name { param(...) ... }'. The
                    // PowerShell form 'function name($a) { }' fails here with "Missing '{'".
                    Ws(false); var fn = new FunctionStmt { Name = Bare() }; Expect('{');
                    var start = _p; Ws(true);
                    if (Keyword("param"))
                    {
                        Expect('(');
                        while (true)
                        {
                            Ws(true); if (C() == ')') { _p++; break; }
                            var type = C() == '[' ? TypeName().ToLowerInvariant() : null; Ws(true);
                            if (C() != '$') throw Err("Missing variable name in param block.");
                            _p++; var n = Name(); Ws(true);
                            Expr def = null; if (C() == '=') { _p++; Ws(true); def = Unary(); Ws(true); }
                            fn.Params.Add((n, type, def));
                            if (C() == ',') _p++;
                        }
                    }
                    fn.Body = Block('}'); fn.Text = _s.Substring(start, _p - start); Expect('}');
                    return fn;
                }
                foreach (var k in new[] { "return", "throw", "continue" })
                    if (Keyword(k)) { Ws(false); return new FlowStmt { Kind = k, Value = k == "continue" || AtEnd() ? null : Pipeline() }; }
                if (C() == '$')
                {
                    var save = _p;
                    var target = Postfix(Primary());
                    Ws(false);
                    // Only '=' and '+=' are parsed as assignments. PowerShell's '-=', '*=', '/=',
                    // '%=', '++' and '--' are not.
                    if (((C() == '=' && C(1) != '=') || (C() == '+' && C(1) == '=')) && (target is VarExpr || target is IndexExpr || target is MemberExpr))
                    {
                        var plus = C() == '+'; _p += plus ? 2 : 1; Ws(true);
                        return new AssignStmt { Target = target, Value = Statement(), Plus = plus };
                    }
                    _p = save;
                }
                return Pipeline();
            }

            private PipelineStmt Pipeline()
            {
                var pl = new PipelineStmt();
                while (true)
                {
                    Ws(false);
                    pl.Elements.Add(Element());
                    Ws(false);
                    if (C() == '|' && C(1) != '|') { _p++; Ws(true); continue; }
                    return pl;
                }
            }

            private Element Element()
            {
                var c = C();
                if (char.IsLetter(c) || c == '?' || c == '%' || c == '_')
                    return Command();
                if (c == '&' || c == '.') { _p++; Ws(false); return Command(); }
                return new Element { Expr = Expression() };
            }

            private Element Command()
            {
                var name = C() == '\'' || C() == '"' ? Interpreter.Text(Primary().Eval(null)) : Bare();
                var el = new Element { Command = name, Args = new List<Arg>() };
                while (true)
                {
                    Ws(false);
                    if (AtEnd()) return el;
                    if (C() == '-' && (char.IsLetter(C(1)) || C(1) == '_'))
                    {
                        _p++;
                        var arg = new Arg { Name = Ident() };
                        if (C() == ':') { _p++; Ws(false); arg.Value = ArgValue(); }
                        else
                        {
                            var save = _p; Ws(false);
                            if (AtEnd() || (C() == '-' && char.IsLetter(C(1)))) _p = save;
                            else arg.Value = ArgValue();
                        }
                        el.Args.Add(arg);
                    }
                    else if (C() == '@' && (char.IsLetter(C(1)) || C(1) == '_'))
                    {
                        _p++; el.Args.Add(new Arg { Splat = true, Value = new VarExpr { Name = Name() } });
                    }
                    else el.Args.Add(new Arg { Value = ArgValue() });
                }
            }

            private Expr ArgValue()
            {
                var first = ArgOne(); Ws(false);
                if (C() != ',') return first;
                var items = new List<Expr> { first };
                while (C() == ',') { _p++; Ws(true); items.Add(ArgOne()); Ws(false); }
                return new ArrayExpr { Items = items };
            }

            private Expr ArgOne()
            {
                var c = C();
                if (c == '\'' || c == '"' || c == '$' || c == '(' || c == '@' || c == '{' || c == '[') return Postfix(Primary());
                var w = Bare();
                if (w.Length == 0) throw Err($"Unexpected token '{c}' in expression or statement.");
                return new ConstExpr { V = Number(w) ?? w };
            }

            private string Bare()
            {
                var sb = new StringBuilder();
                while (_p < _s.Length && !char.IsWhiteSpace(C()) && ";|(){},'\"".IndexOf(C()) < 0) sb.Append(_s[_p++]);
                return sb.ToString();
            }

            private static object Number(string w)
            {
                // A hex literal above int.MaxValue becomes a long here. For example, 0xFFFFFFFF
                // yields 4294967295, while Windows PowerShell reads it as the int -1.
                if (w.StartsWith("0x", StringComparison.OrdinalIgnoreCase) && long.TryParse(w.Substring(2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out var h)) return h <= int.MaxValue ? (object)(int)h : h;
                if (int.TryParse(w, NumberStyles.Integer, CultureInfo.InvariantCulture, out var i)) return i;
                if (long.TryParse(w, NumberStyles.Integer, CultureInfo.InvariantCulture, out var l)) return l;
                if (w.Length > 0 && char.IsDigit(w[0]) && double.TryParse(w, NumberStyles.Float, CultureInfo.InvariantCulture, out var d)) return d;
                return null;
            }

            private string Name()
            {
                // A scope or drive prefix is not understood here. For example, $env:PATH reads the
                // variable "env" and leaves ":PATH" as the following text, whereas PowerShell
                // reads the PATH environment variable.
                if (C() == '{') { var e = _s.IndexOf('}', _p); if (e < 0) throw Err("Missing '}'."); var v = _s.Substring(_p + 1, e - _p - 1); _p = e + 1; return v; }
                var n = Ident();
                if (n.Length == 0) throw Err("Invalid variable reference.");
                return n;
            }

            private string Ident() { var st = _p; while (char.IsLetterOrDigit(C()) || C() == '_') _p++; return _s.Substring(st, _p - st); }

            private Expr Expression()
            {
                var l = Comparison();
                while (true)
                {
                    var save = _p; Ws(false);
                    var op = C() != '-' ? null : Keyword("-and") ? "and" : Keyword("-or") ? "or" : null;
                    if (op != null) { Ws(true); l = new BinExpr { Op = op, L = l, R = Comparison() }; }
                    else { _p = save; return l; }
                }
            }

            private Expr Comparison()
            {
                var l = Comma();
                while (true)
                {
                    var save = _p; Ws(false);
                    if (C() == '-' && char.IsLetter(C(1)))
                    {
                        var st = _p + 1; var e = st;
                        while (e < _s.Length && char.IsLetter(_s[e])) e++;
                        var op = _s.Substring(st, e - st).ToLowerInvariant();
                        // The 'c' and 'i' prefixes are both stripped, so -ceq and -ieq both reach
                        // the interpreter as "eq". The case-sensitive request of the 'c' forms is
                        // lost, whereas PowerShell compares case-sensitively for those forms.
                        if ((op.StartsWith("i") || op.StartsWith("c")) && Ops.Contains(op.Substring(1)) && !Ops.Contains(op)) op = op.Substring(1);
                        if (Ops.Contains(op)) { _p = e; Ws(true); l = new BinExpr { Op = op, L = l, R = Comma() }; continue; }
                    }
                    _p = save; return l;
                }
            }

            private Expr Comma()
            {
                var first = Additive(); var save = _p; Ws(false);
                if (C() != ',') { _p = save; return first; }
                var items = new List<Expr> { first };
                while (C() == ',') { _p++; Ws(true); items.Add(Additive()); save = _p; Ws(false); }
                _p = save;
                return new ArrayExpr { Items = items };
            }

            private Expr Additive()
            {
                var l = Unary();
                while (true)
                {
                    var save = _p; Ws(false);
                    if (C() != '+' || C(1) == '=') { _p = save; return l; }
                    _p++; Ws(true); l = new BinExpr { Op = "+", L = l, R = Unary() };
                }
            }

            private Expr Unary()
            {
                Ws(false);
                if (C() == '!') { _p++; return new NotExpr { E = Unary() }; }
                if (C() == '-' && Keyword("-not")) { Ws(false); return new NotExpr { E = Unary() }; }
                return Postfix(Primary());
            }

            private Expr Postfix(Expr e)
            {
                while (true)
                {
                    if (C() == '.' && (char.IsLetter(C(1)) || C(1) == '_'))
                    {
                        _p++; var n = Ident();
                        e = C() != '(' ? new MemberExpr { Target = e, Name = n } : (Expr)new MethodExpr { Target = e, Name = n, Args = Args() };
                    }
                    else if (C() == '[') { _p++; Ws(true); var i = Expression(); Expect(']'); e = new IndexExpr { Target = e, Index = i }; }
                    else return e;
                }
            }

            private List<Expr> Args()
            {
                _p++; Ws(true);
                var a = C() == ')' ? null : Expression(); Expect(')');
                return a == null ? new List<Expr>() : a is ArrayExpr ae ? ae.Items : new List<Expr> { a };
            }

            private string TypeName()
            {
                var end = _s.IndexOf(']', _p); if (end < 0) throw Err("Missing ']'.");
                var type = _s.Substring(_p + 1, end - _p - 1).Trim(); _p = end + 1; return type;
            }

            private Expr Primary()
            {
                Ws(false);
                var c = C();
                switch (c)
                {
                    case '$':
                        _p++;
                        if (C() == '(') { _p++; var b = Block(')'); Expect(')'); return new SubExpr { Body = b }; }
                        return new VarExpr { Name = Name() };
                    case '\'': return new ConstExpr { V = Single() };
                    case '"': return Double();
                    case '(': { var st = Paren(); return new SubExpr { Body = new List<Stmt> { st } }; }
                    case '{':
                        {
                            var start = _p; var b = Braced();
                            return new BlockExpr { Block = new ScriptBlockValue(b, _s.Substring(start + 1, _p - start - 2)) };
                        }
                    // Only @( ) and @{ } follow '@' here. PowerShell here-strings such as @" ...
                    // "@ throw "Unrecognized token".
                    case '@':
                        _p++;
                        if (C() == '(') { _p++; var b = Block(')'); Expect(')'); return new SubExpr { Body = b, ForceArray = true }; }
                        if (C() == '{')
                        {
                            _p++; var h = new HashExpr();
                            while (true)
                            {
                                Ws(true); while (C() == ';') { _p++; Ws(true); }
                                if (C() == '}') { _p++; return h; }
                                var key = C() == '\'' ? Single() : C() == '"' ? Interpreter.Text(Double().Eval(null)) : Ident();
                                Expect('='); Ws(true);
                                h.Entries.Add((key, Statement()));
                            }
                        }
                        throw Err("Unrecognized token in source text.");
                }
                if (c == '[')
                {
                    var type = TypeName();
                    if (C() == ':' && C(1) == ':') { _p += 2; var n = Ident(); return new StaticExpr { Type = type, Name = n, Args = C() == '(' ? Args() : null }; }
                    Ws(false);
                    return new CastExpr { Type = type.ToLowerInvariant(), E = Postfix(Primary()) };
                }
                // Multiplier and type suffixes are not supported. For example, 1kb reaches Number
                // as "1kb", which parses as nothing and throws "Bad numeric constant", while
                // PowerShell evaluates it as 1024.
                if (char.IsDigit(c) || (c == '-' && char.IsDigit(C(1))))
                {
                    var st = _p; _p++;
                    while (char.IsLetterOrDigit(C()) || C() == '.') _p++;
                    var n = Number(_s.Substring(st, _p - st));
                    if (n == null) throw Err("Bad numeric constant.");
                    return new ConstExpr { V = n };
                }
                if (char.IsLetter(c) || c == '_') return new BarewordExpr { Name = Ident() };
                throw Err($"Unexpected token '{c}' in expression or statement.");
            }

            private string Single()
            {
                _p++; var sb = new StringBuilder();
                while (true)
                {
                    if (_p >= _s.Length) throw Err("The string is missing the terminator: '.");
                    var c = C(); _p++;
                    if (c == '\'') { if (C() == '\'') { sb.Append('\''); _p++; } else return sb.ToString(); }
                    else sb.Append(_s[_p - 1]);
                }
            }

            private Expr Double()
            {
                _p++; var parts = new List<object>(); var sb = new StringBuilder();
                while (true)
                {
                    if (_p >= _s.Length) throw Err("The string is missing the terminator: \".");
                    var c = C();
                    if (c == '"') { _p++; if (C() == '"') { sb.Append('"'); _p++; continue; } break; }
                    if (c == '`' && _p + 1 < _s.Length)
                    {
                        var n = _s[_p + 1]; _p += 2;
                        // Only `n, `r, `t and `0 are translated. Any other escaped character is
                        // kept as itself, so `a gives 'a' rather than the alert character that
                        // PowerShell produces.
                        sb.Append(n == 'n' ? '\n' : n == 'r' ? '\r' : n == 't' ? '\t' : n == '0' ? '\0' : n);
                        continue;
                    }
                    if (c == '$' && (char.IsLetter(C(1)) || C(1) == '_' || C(1) == '{' || C(1) == '('))
                    {
                        parts.Add(sb.ToString()); sb.Clear(); _p++;
                        if (C() == '(') { _p++; var b = Block(')'); Expect(')'); parts.Add(new SubExpr { Body = b }); }
                        else parts.Add(new VarExpr { Name = Name() });
                        continue;
                    }
                    sb.Append(_s[_p++]);
                }
                parts.Add(sb.ToString());
                return new StringExpr { Parts = parts };
            }
        }
    }
}
