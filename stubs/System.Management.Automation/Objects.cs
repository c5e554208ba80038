// Stand-in for PowerShell's System.Management.Automation: objects, errors and the PowerShell pipeline class used by the suite.
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Management.Automation.Runspaces;
using System.Net;
using System.Reflection;
using System.Security;

namespace System.Management.Automation
{
    public sealed class PSCustomObject
    {
        internal static readonly PSCustomObject SelfInstance = new PSCustomObject();
        private PSCustomObject() { }
        public override string ToString() => "";
    }

    public class PSObject
    {
        private readonly object _base;
        internal readonly List<PSPropertyInfo> Notes = new List<PSPropertyInfo>();
        public PSObject() : this(PSCustomObject.SelfInstance) { }
        public PSObject(object obj)
        {
            _base = obj ?? throw new ArgumentNullException(nameof(obj));
            if (obj is PSCustomObject) { TypeNames.Add("System.Management.Automation.PSCustomObject"); TypeNames.Add("System.Object"); }
            else for (var t = obj.GetType(); t != null; t = t.BaseType) TypeNames.Add(t.FullName);
        }
        public static PSObject AsPSObject(object obj) => obj as PSObject ?? new PSObject(obj);
        public object ImmediateBaseObject => _base;
        public object BaseObject => _base is PSObject p ? p.BaseObject : _base;
        public Collection<string> TypeNames { get; } = new Collection<string>();
        public PSMemberInfoCollection<PSPropertyInfo> Properties => new PSMemberInfoCollection<PSPropertyInfo>(AllProperties());
        /// <summary>
        /// Members holds only properties in this stub, while the real PSObject.Members also lists
        /// methods and the other member kinds.
        /// </summary>
        public PSMemberInfoCollection<PSMemberInfo> Members => new PSMemberInfoCollection<PSMemberInfo>(AllProperties());

        private List<PSPropertyInfo> AllProperties()
        {
            var all = new List<PSPropertyInfo>(Notes);
            if (_base is PSObject inner) all.AddRange(inner.AllProperties());
            else if (!(_base is PSCustomObject))
                foreach (var p in _base.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
                    if (p.CanRead && p.GetIndexParameters().Length == 0 && !all.Any(n => n.Name.Equals(p.Name, StringComparison.OrdinalIgnoreCase)))
                        all.Add(new PSProperty(_base, p));
            return all;
        }

        internal PSObject Note(string name, object value)
        {
            Notes.RemoveAll(n => n.Name.Equals(name, StringComparison.OrdinalIgnoreCase));
            Notes.Add(new PSNoteProperty(name, value));
            return this;
        }

        public override string ToString() => _base is PSCustomObject
            ? "@{" + string.Join("; ", Notes.Select(n => n.Name + "=" + n.Value)) + "}"
            : _base.ToString();
    }

    public class PSMemberInfoCollection<T> : IEnumerable<T> where T : PSMemberInfo
    {
        private readonly IList<PSPropertyInfo> _items;
        internal PSMemberInfoCollection(IList<PSPropertyInfo> items) { _items = items; }
        public T this[string name] => (T)(object)_items.FirstOrDefault(i => i.Name.Equals(name, StringComparison.OrdinalIgnoreCase));
        public IEnumerator<T> GetEnumerator() => _items.Cast<T>().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public abstract class PSMemberInfo
    {
        public string Name { get; protected set; }
        public abstract object Value { get; set; }
        public abstract string TypeNameOfValue { get; }
    }

    public abstract class PSPropertyInfo : PSMemberInfo { }

    public class PSNoteProperty : PSPropertyInfo
    {
        private object _value;
        public PSNoteProperty(string name, object value) { Name = name; _value = value; }
        public override object Value { get => _value; set => _value = value; }
        public override string TypeNameOfValue => _value?.GetType().FullName ?? "System.Object";
    }

    public class PSProperty : PSPropertyInfo
    {
        private readonly object _target;
        private readonly PropertyInfo _prop;
        internal PSProperty(object target, PropertyInfo prop) { _target = target; _prop = prop; Name = prop.Name; }
        public override object Value { get => _prop.GetValue(_target); set => _prop.SetValue(_target, value); }
        public override string TypeNameOfValue => _prop.PropertyType.FullName;
    }

    public sealed class PSCredential
    {
        public PSCredential(string userName, SecureString password) { UserName = userName; Password = password; }
        public string UserName { get; }
        public SecureString Password { get; }
        public NetworkCredential GetNetworkCredential()
        {
            var c = new NetworkCredential(UserName, Password);
            var i = UserName?.IndexOf('\\') ?? -1;
            if (i > 0) { c.Domain = UserName.Substring(0, i); c.UserName = UserName.Substring(i + 1); }
            return c;
        }
    }

    public class PSVariable
    {
        public PSVariable(string name, object value) { Name = name; Value = value; }
        public string Name { get; }
        public virtual object Value { get; set; }
    }

    public sealed class PSModuleInfo
    {
        internal PSModuleInfo(string name) { Name = name; }
        public string Name { get; }
        public override string ToString() => Name;
    }

    public enum PSCredentialTypes { Generic = 1, Domain = 2, Default = 3 }
    [Flags] public enum PSCredentialUIOptions { None = 0, ValidateUserNameSyntax = 1, AlwaysPrompt = 2, ReadOnlyUserName = 3, Default = 1 }

    public class ProgressRecord
    {
        public ProgressRecord(int activityId, string activity, string statusDescription) { ActivityId = activityId; Activity = activity; StatusDescription = statusDescription; }
        public int ActivityId { get; }
        public string Activity { get; }
        public string StatusDescription { get; }
        public int PercentComplete { get; set; } = -1;
        /// <summary>
        /// This stub prints fixed values for the parent id, current operation, seconds remaining
        /// and record type, where the real ProgressRecord prints the record's own values for them.
        /// </summary>
        public override string ToString() => $"parent = -1 id = {ActivityId} act = {Activity} stat = {StatusDescription} cur =  pct = {PercentComplete} sec = -1 type = Processing/Completed";
    }

    public enum ErrorCategory { NotSpecified = 0, InvalidArgument = 5, InvalidOperation = 8, ObjectNotFound = 13, SecurityError = 18, FromStdErr = 29, ResourceUnavailable = 14, OpenError = 11, AuthenticationError = 28 }

    public class ErrorCategoryInfo
    {
        private readonly ErrorRecord _er;
        internal ErrorCategoryInfo(ErrorRecord er, ErrorCategory category) { _er = er; Category = category; }
        public ErrorCategory Category { get; }
        public string Activity => _er.InvocationInfo?.InvocationName ?? "";
        public string Reason => _er.Exception?.GetType().Name ?? "";
        public string TargetName => _er.TargetObject?.ToString() ?? "";
        public string TargetType => _er.TargetObject?.GetType().Name ?? "";
        public override string ToString() => $"{Category}: ({TargetName}:{TargetType}) [{Activity}], {Reason}";
    }

    public class ErrorDetails
    {
        public ErrorDetails(string message) { Message = message; }
        public string Message { get; }
        public string RecommendedAction { get; set; } = "";
    }

    public enum CommandOrigin { Runspace, Internal }

    public class InvocationInfo
    {
        internal InvocationInfo(string name, string line) { InvocationName = name; Line = line; }
        /// <summary>
        /// This stub returns fixed values for CommandOrigin, ExpectingInput, HistoryId, pipeline
        /// length and position, script line number and script name, whereas PowerShell fills them
        /// from the actual invocation.
        /// </summary>
        public CommandOrigin CommandOrigin => CommandOrigin.Runspace;
        public bool ExpectingInput => false;
        public long HistoryId => 1;
        public string InvocationName { get; }
        public string Line { get; }
        public int OffsetInLine => Math.Max(0, Line.IndexOf(InvocationName, StringComparison.OrdinalIgnoreCase)) + 1;
        public int PipelineLength => 1;
        public int PipelinePosition => 1;
        public string PositionMessage => "At line:1 char:" + OffsetInLine + "\r\n+ " + Line;
        public int ScriptLineNumber => 1;
        public string ScriptName => "";
        public override string ToString() => InvocationName;
    }

    public class ErrorRecord
    {
        public ErrorRecord(Exception exception, string errorId, ErrorCategory errorCategory, object targetObject)
        {
            Exception = exception; FullyQualifiedErrorId = errorId; TargetObject = targetObject;
            CategoryInfo = new ErrorCategoryInfo(this, errorCategory);
        }
        public Exception Exception { get; }
        public string FullyQualifiedErrorId { get; }
        public object TargetObject { get; }
        public ErrorCategoryInfo CategoryInfo { get; }
        public ErrorDetails ErrorDetails { get; set; }
        public InvocationInfo InvocationInfo { get; internal set; }
        public override string ToString() => ErrorDetails?.Message ?? Exception?.Message ?? FullyQualifiedErrorId;
    }

    public class RuntimeException : SystemException
    {
        private ErrorRecord _er;
        public RuntimeException() { }
        public RuntimeException(string message) : base(message) { }
        public RuntimeException(string message, Exception inner) : base(message, inner) { }
        internal RuntimeException(string message, string errorId, ErrorCategory category, object target) : base(message)
        { _er = new ErrorRecord(this, errorId, category, target); }
        public virtual ErrorRecord ErrorRecord => _er ?? (_er = new ErrorRecord(this, GetType().Name, ErrorCategory.NotSpecified, null));
    }

    public class RemoteException : RuntimeException
    {
        public RemoteException(string message) : base(message) { }
    }

    public class CommandNotFoundException : RuntimeException
    {
        public CommandNotFoundException(string message) : base(message) { }
    }

    public class SessionStateException : RuntimeException
    {
        public SessionStateException(string message) : base(message) { }
    }

    public class ParseException : RuntimeException
    {
        public ParseException(string message) : base(message) { }
    }

    public class PSNotImplementedException : NotImplementedException
    {
        public PSNotImplementedException(string message) : base(message) { }
    }

    public class InvalidPowerShellStateException : SystemException
    {
        public InvalidPowerShellStateException(string message) : base(message) { }
    }

    public class WarningRecord
    {
        public WarningRecord(string message) { Message = message; }
        public string Message { get; }
        public override string ToString() => Message;
    }

    public class VerboseRecord
    {
        public VerboseRecord(string message) { Message = message; }
        public string Message { get; }
        public override string ToString() => Message;
    }

    public class InformationRecord
    {
        public InformationRecord(object messageData, string source) { MessageData = messageData; Source = source; }
        public object MessageData { get; }
        public string Source { get; }
        public override string ToString() => Convert.ToString(MessageData);
    }

    /// <summary>
    /// This stub is a plain Collection, without the thread safety, DataAdded events and Complete
    /// method of PowerShell's PSDataCollection.
    /// </summary>
    public class PSDataCollection<T> : Collection<T> { }

    public sealed class PSDataStreams
    {
        public PSDataCollection<ErrorRecord> Error { get; } = new PSDataCollection<ErrorRecord>();
        public PSDataCollection<WarningRecord> Warning { get; } = new PSDataCollection<WarningRecord>();
        public PSDataCollection<VerboseRecord> Verbose { get; } = new PSDataCollection<VerboseRecord>();
        public PSDataCollection<InformationRecord> Information { get; } = new PSDataCollection<InformationRecord>();
        public void ClearStreams() { Error.Clear(); Warning.Clear(); Verbose.Clear(); Information.Clear(); }
    }

    public sealed class PSCommand
    {
        internal readonly List<Command> Items = new List<Command>();
        public void Clear() => Items.Clear();
    }

    public sealed class PowerShell : IDisposable
    {
        private Runspace _runspace;
        private PowerShell() { }
        public static PowerShell Create() => new PowerShell();
        public PSCommand Commands { get; } = new PSCommand();
        public PSDataStreams Streams { get; } = new PSDataStreams();
        public bool HadErrors => Streams.Error.Count > 0;
        public Runspace Runspace
        {
            get { if (_runspace == null) { _runspace = RunspaceFactory.CreateRunspace(); _runspace.Open(); } return _runspace; }
            set => _runspace = value;
        }
        public PowerShell AddScript(string script) { Commands.Items.Add(new Command(script, true)); return this; }
        public PowerShell AddCommand(string command) { Commands.Items.Add(new Command(command)); return this; }
        public PowerShell AddParameter(string name, object value) { Commands.Items.Last().Parameters.Add(name, value); return this; }
        public PowerShell AddParameter(string name) => AddParameter(name, true);
        public PowerShell AddArgument(object value) => AddParameter(null, value);
        public Collection<PSObject> Invoke()
        {
            if (Commands.Items.Count == 0) throw new InvalidOperationException("No commands are specified.");
            return new Collection<PSObject>(Runspace.Run(Commands.Items, Streams).Select(PSObject.AsPSObject).ToList());
        }
        /// <summary>
        /// Dispose does nothing in this stub, unlike PowerShell's, which releases the pipeline's
        /// resources.
        /// </summary>
        public void Dispose() { }
    }
}
