// Stand-in for System.Data.SQLite: connections, commands and custom SQL functions, handed on to Mono's Mono.Data.Sqlite and libsqlite3.
using System.Collections.Generic;
using System.Data.Common;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using M = Mono.Data.Sqlite;

namespace System.Data.SQLite
{
    public enum FunctionType { Scalar = 0 }

    [Flags]
    public enum SQLiteFunctionFlags { Deterministic = 0x800 }

    [AttributeUsage(AttributeTargets.Class, Inherited = false)]
    public sealed class SQLiteFunctionAttribute : Attribute
    {
        internal SQLiteFunctionFlags Flags;
        public SQLiteFunctionAttribute() { }
        public SQLiteFunctionAttribute(string name, int argumentCount, FunctionType functionType, SQLiteFunctionFlags functionFlags)
        {
            Name = name; Arguments = argumentCount; FuncType = functionType; Flags = functionFlags;
        }
        public string Name { get; set; }
        public int Arguments { get; set; }
        public FunctionType FuncType { get; set; }
    }

    public abstract class SQLiteFunction
    {
        public virtual object Invoke(object[] args) { return null; }
    }

    public class SQLiteFunctionEx : SQLiteFunction { }

    public class SQLiteException : Exception
    {
        public SQLiteException(int errorCode, string message) : base(message) { HResult = errorCode; }
    }

    public class SQLiteConnectionStringBuilder : DbConnectionStringBuilder
    {
        public string DataSource { get { return Get("Data Source"); } set { this["Data Source"] = value; } }
        public string FullUri { get { return Get("FullUri"); } set { this["FullUri"] = value; } }
        public string Password { get { return Get("Password"); } set { this["Password"] = value; } }
        private string Get(string key) { object v; return TryGetValue(key, out v) ? Convert.ToString(v) : null; }
    }

    public class SQLiteConnection : IDisposable
    {
        internal readonly M.SqliteConnection C;
        private readonly Dictionary<string, Native.Callback> _bound = new Dictionary<string, Native.Callback>();
        public SQLiteConnection(string connectionString) { C = new M.SqliteConnection(connectionString); }
        public ConnectionState State { get { return C.State; } }
        public int DefaultTimeout { get { return C.DefaultTimeout; } set { C.DefaultTimeout = value; } }
        public void Open() { C.Open(); }
        public void Close() { C.Close(); }
        public void Dispose() { C.Dispose(); }
        public SQLiteCommand CreateCommand() { return new SQLiteCommand(C.CreateCommand()) { _cn = this }; }
        public SQLiteTransaction BeginTransaction(IsolationLevel isolationLevel) { return new SQLiteTransaction(C.BeginTransaction(isolationLevel)); }

        public void BindFunction(SQLiteFunctionAttribute functionAttribute, SQLiteFunction function)
        {
            // FuncType is not read, so every function is bound as a scalar with UTF-8 text,
            // whereas the library also binds aggregate and collation functions.
            Native.Callback cb = (ctx, n, argv) => Native.Call(function, ctx, n, argv);
            Bind(functionAttribute.Name, functionAttribute.Arguments, functionAttribute.Flags, cb);
        }

        /// <summary>
        /// The registered argument is ignored here, and only functions bound through this object's
        /// BindFunction are removed, whereas the library uses it to decide whether globally
        /// registered functions are unbound too.
        /// </summary>
        public bool UnbindAllFunctions(bool registered)
        {
            foreach (var key in new List<string>(_bound.Keys))
                Bind(key.Substring(key.IndexOf('/') + 1), int.Parse(key.Substring(0, key.IndexOf('/'))), 0, null);
            return true;
        }

        private void Bind(string name, int args, SQLiteFunctionFlags flags, Native.Callback cb)
        {
            object sqlBase = typeof(M.SqliteConnection).GetField("_sql", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(C);
            object handle = sqlBase.GetType().GetField("_sql", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(sqlBase);
            IntPtr db = (IntPtr)typeof(CriticalHandle).GetField("handle", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(handle);
            int rc = Native.sqlite3_create_function_v2(db, name, args, 1 | (int)flags, IntPtr.Zero, cb, null, null, IntPtr.Zero);
            if (rc != 0) throw new SQLiteException(rc, "Binding the function " + name + " failed.");
            if (cb == null) _bound.Remove(args + "/" + name); else _bound[args + "/" + name] = cb;
        }
    }

    public class SQLiteTransaction : IDisposable
    {
        internal readonly M.SqliteTransaction T;
        internal SQLiteTransaction(M.SqliteTransaction t) { T = t; }
        public void Commit() { T.Commit(); }
        public void Rollback() { T.Rollback(); }
        public void Dispose() { T.Dispose(); }
    }

    public class SQLiteCommand : IDisposable, ICloneable
    {
        internal readonly M.SqliteCommand C;
        internal SQLiteConnection _cn;
        private SQLiteTransaction _t;
        internal SQLiteCommand(M.SqliteCommand c) { C = c; Parameters = new SQLiteParameterCollection(c.Parameters); }
        public SQLiteParameterCollection Parameters { get; }
        public string CommandText { get { return C.CommandText; } set { C.CommandText = value; } }
        public SQLiteConnection Connection { get { return _cn; } set { _cn = value; C.Connection = value == null ? null : value.C; } }
        public SQLiteTransaction Transaction { get { return _t; } set { _t = value; C.Transaction = value == null ? null : value.T; } }
        public int ExecuteNonQuery() { return C.ExecuteNonQuery(); }
        public object ExecuteScalar() { return C.ExecuteScalar(); }
        public DbDataReader ExecuteReader() { return C.ExecuteReader(); }
        public object Clone() { return new SQLiteCommand((M.SqliteCommand)C.Clone()) { _cn = _cn, _t = _t }; }
        public void Dispose() { C.Dispose(); }
    }

    public class SQLiteParameterCollection
    {
        private readonly M.SqliteParameterCollection P;
        internal SQLiteParameterCollection(M.SqliteParameterCollection p) { P = p; }
        public int Add(SQLiteParameter parameter) { return P.Add(parameter.P); }
        public SQLiteParameter this[string parameterName] { get { return new SQLiteParameter(P[parameterName]); } }
    }

    public class SQLiteParameter
    {
        internal readonly M.SqliteParameter P;
        internal SQLiteParameter(M.SqliteParameter p) { P = p; }
        public SQLiteParameter(string parameterName, object value) { P = new M.SqliteParameter(parameterName, value); }
        public object Value { get { return P.Value; } set { P.Value = value; } }
    }

    public sealed class SQLiteBlob : IDisposable
    {
        internal byte[] Data;
        private SQLiteBlob() { }
        /// <summary>
        /// Dispose releases nothing here, since the blob is only a byte array in this stub, whereas
        /// the library closes an open SQLite blob handle.
        /// </summary>
        public void Dispose() { }
    }

    public class SQLiteBlobStream : MemoryStream
    {
        private readonly SQLiteBlob _blob;
        public SQLiteBlobStream(SQLiteBlob blob) : base(blob.Data, true) { _blob = blob; }
        protected override void Dispose(bool disposing) { if (disposing) _blob.Dispose(); base.Dispose(disposing); }
    }

    internal static class Native
    {
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        internal delegate void Callback(IntPtr ctx, int argc, IntPtr argv);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        internal delegate void Final(IntPtr ctx);

        private const string Lib = "sqlite3";
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)]
        internal static extern int sqlite3_create_function_v2(IntPtr db, [MarshalAs(UnmanagedType.LPStr)] string name, int nArg, int eTextRep, IntPtr pApp, Callback xFunc, Callback xStep, Final xFinal, IntPtr xDestroy);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern int sqlite3_value_type(IntPtr v);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern long sqlite3_value_int64(IntPtr v);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern double sqlite3_value_double(IntPtr v);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern IntPtr sqlite3_value_text(IntPtr v);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern IntPtr sqlite3_value_blob(IntPtr v);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern int sqlite3_value_bytes(IntPtr v);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern void sqlite3_result_int64(IntPtr ctx, long v);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern void sqlite3_result_double(IntPtr ctx, double v);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern void sqlite3_result_text(IntPtr ctx, byte[] v, int n, IntPtr destructor);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern void sqlite3_result_blob(IntPtr ctx, byte[] v, int n, IntPtr destructor);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern void sqlite3_result_null(IntPtr ctx);
        [DllImport(Lib, CallingConvention = CallingConvention.Cdecl)] private static extern void sqlite3_result_error(IntPtr ctx, byte[] msg, int n);

        private static readonly IntPtr Transient = new IntPtr(-1);

        internal static void Call(SQLiteFunction f, IntPtr ctx, int argc, IntPtr argv)
        {
            try
            {
                var args = new object[argc];
                for (int i = 0; i < argc; i++)
                {
                    IntPtr v = Marshal.ReadIntPtr(argv, i * IntPtr.Size);
                    switch (sqlite3_value_type(v))
                    {
                        case 1: args[i] = sqlite3_value_int64(v); break;
                        case 2: args[i] = sqlite3_value_double(v); break;
                        case 3: args[i] = Encoding.UTF8.GetString(Bytes(sqlite3_value_text(v), sqlite3_value_bytes(v))); break;
                        case 4: args[i] = Bytes(sqlite3_value_blob(v), sqlite3_value_bytes(v)); break;
                        default: args[i] = DBNull.Value; break;
                    }
                }
                object r = f.Invoke(args);
                if (r == null || r is DBNull) sqlite3_result_null(ctx);
                else if (r is byte[] b) sqlite3_result_blob(ctx, b, b.Length, Transient);
                else if (r is bool flag) sqlite3_result_int64(ctx, flag ? 1 : 0);
                else if (r is double || r is float || r is decimal) sqlite3_result_double(ctx, Convert.ToDouble(r));
                else if (r is IConvertible && !(r is string) && !(r is char) && !(r is DateTime)) sqlite3_result_int64(ctx, Convert.ToInt64(r));
                else { var t = Encoding.UTF8.GetBytes(r.ToString()); sqlite3_result_text(ctx, t, t.Length, Transient); }
            }
            catch (Exception ex)
            {
                var m = Encoding.UTF8.GetBytes(ex.Message);
                sqlite3_result_error(ctx, m, m.Length);
            }
        }

        private static byte[] Bytes(IntPtr p, int n)
        {
            var b = new byte[n];
            if (n > 0) Marshal.Copy(p, b, 0, n);
            return b;
        }
    }
}
