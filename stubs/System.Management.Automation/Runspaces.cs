// Stand-in for PowerShell runspaces (System.Management.Automation.Runspaces): local runspaces and remote ones to the stand-in Exchange servers.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Management.Automation.Host;
using System.Management.Automation.Remoting;

namespace System.Management.Automation.Runspaces
{
    public enum RunspaceState { BeforeOpen, Opening, Opened, Closed, Closing, Broken, Disconnecting, Disconnected, Connecting }
    public enum OutputBufferingMode { None, Drop, Block }
    public enum AuthenticationMechanism { Default = 0, Basic = 1, Negotiate = 2, NegotiateWithImplicitCredential = 3, Credssp = 4, Digest = 5, Kerberos = 6 }

    public sealed class RunspaceStateInfo
    {
        internal RunspaceStateInfo(RunspaceState state) { State = state; }
        public RunspaceState State { get; }
        public override string ToString() => State.ToString();
    }

    public abstract class RunspaceConnectionInfo
    {
        public abstract string ComputerName { get; set; }
        public abstract PSCredential Credential { get; set; }
        public abstract AuthenticationMechanism AuthenticationMechanism { get; set; }
    }

    public sealed class WSManConnectionInfo : RunspaceConnectionInfo
    {
        /// <summary>
        /// Only the host part of the URI and the credential are kept. The scheme, port, path and
        /// shellUri are ignored, whereas PowerShell's WSManConnectionInfo keeps both ConnectionUri
        /// and ShellUri.
        /// </summary>
        public WSManConnectionInfo(Uri uri, string shellUri, PSCredential credential) { ComputerName = uri.Host; Credential = credential; }
        public override string ComputerName { get; set; }
        public override PSCredential Credential { get; set; }
        public override AuthenticationMechanism AuthenticationMechanism { get; set; }
    }

    public sealed class PSSession
    {
        internal PSSession(Exchange org, string computerName) { Org = org; ComputerName = computerName; }
        internal readonly Exchange Org;
        public string ComputerName { get; }
        /// <summary>
        /// Every session here has Id 1 and is named Session1. PowerShell gives each new session the
        /// next Id.
        /// </summary>
        public int Id { get; } = 1;
        public string Name => "Session" + Id;
        public override string ToString() => "[PSSession]" + Name;
    }

    public sealed class RunspacePool { }

    public sealed class Command
    {
        public Command(string command) : this(command, false) { }
        public Command(string command, bool isScript) { CommandText = command; IsScript = isScript; }
        public string CommandText { get; }
        public bool IsScript { get; }
        public CommandParameterCollection Parameters { get; } = new CommandParameterCollection();
    }

    public sealed class CommandParameter
    {
        public CommandParameter(string name, object value) { Name = name; Value = value; }
        public string Name { get; }
        public object Value { get; }
    }

    public sealed class CommandParameterCollection : System.Collections.ObjectModel.Collection<CommandParameter>
    {
        public void Add(string name, object value) => Add(new CommandParameter(name, value));
    }

    public class InitialSessionStateEntry
    {
        protected InitialSessionStateEntry(string name) { Name = name; }
        public string Name { get; }
    }

    public sealed class SessionStateVariableEntry : InitialSessionStateEntry
    {
        public SessionStateVariableEntry(string name, object value, string description) : base(name) { Value = value; Description = description; }
        public object Value { get; }
        public string Description { get; }
    }

    public sealed class InitialSessionStateEntryCollection<T> : IEnumerable<T> where T : InitialSessionStateEntry
    {
        private readonly List<T> _items = new List<T>();
        public int Count => _items.Count;
        public T this[int index] => _items[index];
        public void Add(T item) { lock (_items) _items.Add(item); }
        public void RemoveItem(int index) { lock (_items) _items.RemoveAt(index); }
        public IEnumerator<T> GetEnumerator() { lock (_items) return _items.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class InitialSessionState
    {
        internal readonly List<string> Modules = new List<string>();
        /// <summary>
        /// The returned state starts empty, with no commands, providers or variables. PowerShell's
        /// CreateDefault fills it with the built-in commands and providers.
        /// </summary>
        public static InitialSessionState CreateDefault() => new InitialSessionState();
        public InitialSessionStateEntryCollection<SessionStateVariableEntry> Variables { get; } = new InitialSessionStateEntryCollection<SessionStateVariableEntry>();
        public Microsoft.PowerShell.ExecutionPolicy ExecutionPolicy { get; set; }
        public void ImportPSModule(string[] name) => Modules.AddRange(name);
    }

    public sealed class PSVariableIntrinsics
    {
        private readonly Runspace _rs;
        internal PSVariableIntrinsics(Runspace rs) { _rs = rs; }
        public PSVariable Get(string name) { lock (_rs.Variables) return _rs.Variables.TryGetValue(name, out var v) ? new PSVariable(name, v) : null; }
        public void Remove(string name) { lock (_rs.Variables) _rs.Variables.Remove(name); }
    }

    public sealed class SessionStateProxy
    {
        private readonly Runspace _rs;
        internal SessionStateProxy(Runspace rs) { _rs = rs; PSVariable = new PSVariableIntrinsics(rs); }
        public PSVariableIntrinsics PSVariable { get; }
        public object GetVariable(string name) { lock (_rs.Variables) return _rs.Variables.TryGetValue(name, out var v) ? v : null; }
        public void SetVariable(string name, object value) { lock (_rs.Variables) _rs.Variables[name] = value; }
    }

    public static class RunspaceFactory
    {
        public static Runspace CreateRunspace() => new Runspace(null, InitialSessionState.CreateDefault(), null);
        public static Runspace CreateRunspace(InitialSessionState initialSessionState) => new Runspace(null, initialSessionState, null);
        public static Runspace CreateRunspace(PSHost host, InitialSessionState initialSessionState) => new Runspace(host, initialSessionState, null);
        public static Runspace CreateRunspace(RunspaceConnectionInfo connectionInfo) => new Runspace(null, InitialSessionState.CreateDefault(), connectionInfo);
    }

    public class Runspace : IDisposable
    {
        internal readonly Dictionary<string, object> Variables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        internal readonly List<string> Modules = new List<string>();
        internal readonly Dictionary<string, FunctionStmt> Functions = new Dictionary<string, FunctionStmt>(StringComparer.OrdinalIgnoreCase);
        internal readonly PSHost Host;
        internal Exchange Exchange;
        internal HashSet<string> ExchangeCommands;

        internal Runspace(PSHost host, InitialSessionState iss, RunspaceConnectionInfo connectionInfo)
        {
            Host = host; InitialSessionState = iss; ConnectionInfo = connectionInfo;
            SessionStateProxy = new SessionStateProxy(this);
        }
        /// <summary>
        /// Every runspace here is named Runspace1. PowerShell numbers its runspaces in sequence.
        /// </summary>
        public string Name { get; } = "Runspace1";
        public InitialSessionState InitialSessionState { get; }
        public RunspaceConnectionInfo ConnectionInfo { get; }
        public SessionStateProxy SessionStateProxy { get; }
        public RunspaceStateInfo RunspaceStateInfo { get; private set; } = new RunspaceStateInfo(RunspaceState.BeforeOpen);

        /// <summary>
        /// There is no state check here, so calling Open on a runspace that is already open or
        /// closed opens it again. PowerShell throws InvalidRunspaceStateException when Open is
        /// called in any state other than BeforeOpen.
        /// </summary>
        public void Open()
        {
            if (ConnectionInfo != null)
            {
                try { Exchange = Exchange.Connect(ConnectionInfo.ComputerName, ConnectionInfo.Credential); }
                catch (Exception ex)
                {
                    RunspaceStateInfo = new RunspaceStateInfo(RunspaceState.Broken);
                    throw new PSRemotingTransportException($"Connecting to remote server {ConnectionInfo.ComputerName} failed with the following error message : {ex.Message}", ex);
                }
            }
            Modules.AddRange(InitialSessionState.Modules);
            foreach (var v in InitialSessionState.Variables) Variables[v.Name] = v.Value;
            RunspaceStateInfo = new RunspaceStateInfo(RunspaceState.Opened);
        }

        public void Close() { Exchange = null; RunspaceStateInfo = new RunspaceStateInfo(RunspaceState.Closed); }
        public void Dispose() => Close();

        internal List<object> Run(List<Command> commands, PSDataStreams streams)
        {
            if (RunspaceStateInfo.State != RunspaceState.Opened)
                throw new InvalidRunspaceStateException($"The runspace state is not valid for this operation. Current state: {RunspaceStateInfo.State}.");
            try { return new Interpreter(this, streams).RunCommands(commands); }
            catch (ScriptStop stop) { throw stop.InnerException; }
        }
    }

    public class InvalidRunspaceStateException : SystemException
    {
        public InvalidRunspaceStateException(string message) : base(message) { }
    }
}

namespace System.Management.Automation.Remoting
{
    public enum ProxyAccessType { None = 0, IEConfig = 1, WinHttpConfig = 2, AutoDetect = 4, NoProxyServer = 8 }

    public class PSRemotingTransportException : RuntimeException
    {
        public PSRemotingTransportException(string message, Exception inner) : base(message, inner) { }
    }
}

namespace Microsoft.PowerShell
{
    public enum ExecutionPolicy { Unrestricted = 0, RemoteSigned = 1, AllSigned = 2, Restricted = 3, Default = 3, Bypass = 4, Undefined = 5 }
}
