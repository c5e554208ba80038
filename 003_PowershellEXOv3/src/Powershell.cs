/*
 * Copies the EXOV3 files embedded in this assembly into an EXOV3 folder under the application base
 * directory, then runs a PowerShell session through the PSBridge base class that loads
 * ExchangeOnlineManagement.psm1 from that folder. The static constructor does the copying once per
 * bundled version, using an empty marker file named after that version. Each instance constructor
 * checks the host and, on a HeadlessPowershellHost, hooks its PromptChoice event so prompts about
 * the module are answered automatically. Connect resolves a credential and runs
 * Connect-ExchangeOnline under the base execution lock, then writes the credential back to the
 * host; Disconnect and Dispose end the session.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Management.Automation.Host;
using System.Net;
using System.Reflection;
using System.Text.RegularExpressions;

namespace Powershell.EXOv3
{
    public class Powershell : PowerShellBridge.PSBridge
    {
        private AuthHook _authHook;
        private ExchangeOnlineEnvironment _environment;
        /// <summary>
        /// Kept together with _promptChoiceHandler so Dispose can detach the same delegate that
        /// SetupTrustedPublisherPrompt attached.
        /// </summary>
        private global::System.Reflection.EventInfo _promptChoiceEvent;
        private global::System.Delegate _promptChoiceHandler;
        private SessionOptions _sessionOptions;
        private bool _connected;
        /// <summary>
        /// Holds the command list exactly as passed to Connect, including any "o365..." environment
        /// entry, so CreateDuplicateSession can replay it.
        /// </summary>
        private string[] _importedCommands;
        static Powershell()
        {
            var currentAssembly = Assembly.GetExecutingAssembly();
            var hiddenAssembliesFolder = global::System.AppDomain.CurrentDomain.BaseDirectory + "EXOV3";
            if (!Directory.Exists(hiddenAssembliesFolder))
                _ = Directory.CreateDirectory(hiddenAssembliesFolder);
            // Stays 0.0.0 when no version resource is embedded, so any existing marker file then
            // counts as current and extraction is skipped.
            global::System.Version zipVersion = new("0.0.0");
            var rootNamespace = currentAssembly.ExportedTypes.First().Namespace;
            // The bundled version comes from the resource name, e.g.
            // "Root.EXOV3.Assemblies.Version.3.4.0.txt" gives 3.4.0 through the regex below.
            var versionResource = currentAssembly.GetManifestResourceNames().FirstOrDefault(__ => __.StartsWith($"{rootNamespace}.EXOV3.Assemblies.Version", global::System.StringComparison.OrdinalIgnoreCase));
            if (!string.IsNullOrEmpty(versionResource))
                zipVersion = new Version(Regex.Match(versionResource, @"[0-9]+\.[0-9]+\.[0-9]+(?=\.txt)", RegexOptions.IgnoreCase).Value);
            var installedAssemblies = Directory.GetFiles(hiddenAssembliesFolder, "EXOV3.Assemblies.Version*");
            if (installedAssemblies != null)
                foreach (var installedAssembly in installedAssemblies)
                {
                    // Markers may carry a fourth version part; if any marker's version is at least
                    // the bundled one, the files are taken as current and the constructor returns
                    // early.
                    var currentVersion = Regex.Match(installedAssembly, @"[0-9]+\.[0-9]+\.[0-9]+(\.[0-9]+)?(?=\.txt)", RegexOptions.IgnoreCase);
                    if (currentVersion.Success)
                    {
                        var version = new Version(currentVersion.Value);
                        if (version >= zipVersion)
                            return;
                    }
                }
            foreach (var __embeddedResource in currentAssembly.GetManifestResourceNames().Where(__ => __.StartsWith($"{rootNamespace}.EXOV3."
                            , global::System.StringComparison.OrdinalIgnoreCase)))
            {
                if (__embeddedResource.StartsWith($"{rootNamespace}.EXOV3.Assemblies.Version"
                            , global::System.StringComparison.OrdinalIgnoreCase))
                    continue;
                // Cuts the root namespace, its dot and "EXOV3." (6 more characters) from the
                // resource name, e.g. "Root.EXOV3.ExchangeOnlineManagement.psm1" becomes
                // "ExchangeOnlineManagement.psm1".
                var embeddedResourceAssemblyPath = Path.Combine(hiddenAssembliesFolder, __embeddedResource.Substring(rootNamespace.Length + 7));
                if (File.Exists(embeddedResourceAssemblyPath))
                {
                    global::System.IO.Stream resourceStream = currentAssembly.GetManifestResourceStream(__embeddedResource);
                    // FileMode.Create truncates an existing file, so stale files from an older
                    // bundle are overwritten.
                    using (FileStream fs = new(embeddedResourceAssemblyPath, FileMode.Create))
                    {
                        resourceStream.CopyTo(fs);
                    }
                    resourceStream.Dispose();
                }
                else
                {
                    global::System.IO.Stream resourceStream = currentAssembly.GetManifestResourceStream(__embeddedResource);
                    using (FileStream fs = new(embeddedResourceAssemblyPath, FileMode.Create))
                    {
                        resourceStream.CopyTo(fs);
                    }
                    resourceStream.Dispose();
                }
            }
            // Old version markers are removed after extraction; a failed delete is ignored, and
            // the new marker written next records the bundled version.
            foreach (var installedAssembly in installedAssemblies ?? new string[] { })
            {
                try
                {
                    File.Delete(installedAssembly);
                }
                catch (global::System.Exception)
                {
                }
            }
            File.Create(Path.Combine(hiddenAssembliesFolder, $"EXOV3.Assemblies.Version.{zipVersion.ToString()}.txt")).Dispose();
        }

        /// <summary>
        /// The base constructor has already been given the host by the time the null check below
        /// runs; the module path is always the extracted EXOV3 copy.
        /// </summary>
        public Powershell(global::System.Management.Automation.Host.PSHost host)
            : base(new[] { $"{(global::System.AppDomain.CurrentDomain.BaseDirectory)}EXOV3\\ExchangeOnlineManagement.psm1" }, "", null, host)
        {
            if (host is null)
                throw new global::System.ArgumentNullException(nameof(host), $"{nameof(host)} is nothing.");
            SetupTrustedPublisherPrompt();
        }

        public Powershell(global::System.Collections.Generic.Dictionary<string, object> startupVariables, global::System.Management.Automation.Host.PSHost host)
            : base(new[] { $"{(global::System.AppDomain.CurrentDomain.BaseDirectory)}EXOV3\\ExchangeOnlineManagement.psm1" }, "", startupVariables, host)
        {
            if (host is null)
                throw new global::System.ArgumentNullException(nameof(host), $"{nameof(host)} is nothing.");
            SetupTrustedPublisherPrompt();
        }

        public Powershell(string initializationScript, global::System.Management.Automation.Host.PSHost host)
            : base(new[] { $"{(global::System.AppDomain.CurrentDomain.BaseDirectory)}EXOV3\\ExchangeOnlineManagement.psm1" }, initializationScript, null, host)
        {
            if (host is null)
                throw new global::System.ArgumentNullException(nameof(host), $"{nameof(host)} is nothing.");
            SetupTrustedPublisherPrompt();
        }

        /// <summary>
        /// Passing options here fixes what SessionOptions returns and what CreateDuplicateSession
        /// hands to the copy.
        /// </summary>
        public Powershell(global::System.Management.Automation.Host.PSHost host, SessionOptions options)
            : base(new[] { $"{(global::System.AppDomain.CurrentDomain.BaseDirectory)}EXOV3\\ExchangeOnlineManagement.psm1" }, "", null, host)
        {
            _sessionOptions = options;
            if (host is null)
                throw new global::System.ArgumentNullException(nameof(host), $"{nameof(host)} is nothing.");
            SetupTrustedPublisherPrompt();
        }

        public Powershell(global::System.Collections.Generic.Dictionary<string, object> startupVariables, global::System.Management.Automation.Host.PSHost host, SessionOptions options)
            : base(new[] { $"{(global::System.AppDomain.CurrentDomain.BaseDirectory)}EXOV3\\ExchangeOnlineManagement.psm1" }, "", startupVariables, host)
        {
            _sessionOptions = options;
            if (host is null)
                throw new global::System.ArgumentNullException(nameof(host), $"{nameof(host)} is nothing.");
            SetupTrustedPublisherPrompt();
        }

        public Powershell(string initializationScript, global::System.Management.Automation.Host.PSHost host, SessionOptions options)
            : base(new[] { $"{(global::System.AppDomain.CurrentDomain.BaseDirectory)}EXOV3\\ExchangeOnlineManagement.psm1" }, initializationScript, null, host)
        {
            _sessionOptions = options;
            if (host is null)
                throw new global::System.ArgumentNullException(nameof(host), $"{nameof(host)} is nothing.");
            SetupTrustedPublisherPrompt();
        }

        private void SetupTrustedPublisherPrompt()
        {
            // The host is matched by type name and the event found by reflection; other host types
            // get no automatic prompt handling.
            if (Host.GetType().Name == "HeadlessPowershellHost")
            {
                var t = Host.GetType();
                _promptChoiceEvent = t.GetEvent("PromptChoice");
                // Binds by the method name "HostPromptChoice", so renaming that method or changing
                // its signature makes this call throw.
                _promptChoiceHandler = Delegate.CreateDelegate(_promptChoiceEvent.EventHandlerType, this, "HostPromptChoice");
                _promptChoiceEvent.AddEventHandler(Host, _promptChoiceHandler);
            }
        }

        private void HostPromptChoice(string caption, string message, global::System.Collections.ObjectModel.Collection<global::System.Management.Automation.Host.ChoiceDescription> choices, int defaultChoice, ref int response)
        {
            // Only prompts whose message names the module file are answered with choice index 3;
            // any other prompt keeps the response the host supplied.
            if (Regex.IsMatch(message, @"ExchangeOnlineManagement\.psm1", RegexOptions.IgnoreCase))
                response = 3;
        }

        private void _host_PromptChoice(string caption, string message, global::System.Collections.ObjectModel.Collection<global::System.Management.Automation.Host.ChoiceDescription> choices, int defaultChoice, ref int response)
        {
        }

        public SessionOptions SessionOptions
        {
            get
            {
                // A null option set is replaced by SessionOptions.Empty on first read and then
                // kept.
                if (_sessionOptions is null)
                    _sessionOptions = SessionOptions.Empty;
                return _sessionOptions;
            }
        }

        public bool Connected => _connected;

        public string[] InitialImportedCommands => _importedCommands;

        protected override void ShellStartup()
        {
        }

        public Powershell CreateDuplicateSession()
        {
            // Relies on an earlier Connect on this instance, since it reuses the stored
            // environment, the "exoCred" session variable and the stored command list.
            var p = new Powershell(StartupVariables, Host, SessionOptions);
            p.Connect(_environment, get_CredentialVariable("exoCred"), _importedCommands);
            return p;
        }

        public void Connect(params string[] ImportedCommands)
        {
            // Passes a null credential, so Connect falls back to a headless host's credential or
            // connects without a user principal name.
            Connect(ExchangeOnlineEnvironment.O365Default, null, ImportedCommands);
        }

        public void Connect(ExchangeOnlineEnvironment Environment, params string[] ImportedCommands)
        {
            Connect(Environment, null, ImportedCommands);
        }

        public void Connect(IEnumerable<string> ImportedCommands)
        {
            // A null sequence becomes an empty array.
            Connect(ExchangeOnlineEnvironment.O365Default, new NetworkCredential(), ImportedCommands?.ToArray() ?? new string[] { });
        }

        public void Connect(ExchangeOnlineEnvironment Environment, IEnumerable<string> ImportedCommands)
        {
            // An empty NetworkCredential has no user name, so Connect treats it the same as null.
            Connect(Environment, new NetworkCredential(), ImportedCommands?.ToArray() ?? new string[] { });
        }

        public void Connect(NetworkCredential Credential, params string[] ImportedCommands)
        {
            Connect(ExchangeOnlineEnvironment.O365Default, Credential, ImportedCommands);
        }

        public void Connect(ExchangeOnlineEnvironment Environment, NetworkCredential Credential, params string[] ImportedCommands)
        {
            // Holding the base execution lock keeps session variables such as exoCommands and upn
            // from being changed by other calls while the connect script runs.
            lock (ExecutionSyncLocker)
            {
                _environment = Environment;
                _importedCommands = ImportedCommands;
                if (Credential != null && string.IsNullOrEmpty(Credential.UserName))
                    Credential = null;
                if (Credential == null && Host is HeadlessPowershellHost)
                    Credential = ((HeadlessPowershellHost)Host).Credential;
                // Stored even when null, so CreateDuplicateSession reads back whatever credential
                // this call ended up with.
                set_CredentialVariable("exoCred", Credential);
                bool currentThrow = ThrowInvocationErrors;
                if (ImportedCommands.Length > 0)
                {
                    // The first entry starting with "o365" overrides the environment, e.g.
                    // {"o365china", "Get-Mailbox"} gives O365China and imports only Get-Mailbox.
                    string environmentNameOverride = ImportedCommands.FirstOrDefault(__ => __.StartsWith("o365", global::System.StringComparison.OrdinalIgnoreCase));
                    if (!string.IsNullOrEmpty(environmentNameOverride))
                    {
                        // On a failed parse TryParse sets Environment to its default, O365Default;
                        // the entry is still removed from the command list.
                        _ = Enum.TryParse(environmentNameOverride, true, out Environment);
                        ImportedCommands = ImportedCommands.Where(__ => !string.Equals(__, environmentNameOverride, global::System.StringComparison.Ordinal)).ToArray();
                    }
                }
                try
                {
                    ThrowInvocationErrors = true;
                    try
                    {
                        void onTrustAuthHookError(string errTxt)
                        {
                            _credentialConnectError = errTxt;
                        }

                        // Values travel as session variables rather than being pasted into the
                        // script text, so command names and the user name need no quoting.
                        set_Variable("exoCommands", ImportedCommands);
                        if (!string.IsNullOrEmpty(Credential?.UserName))
                        {
                            _authHook = new AuthHook(Credential, onTrustAuthHookError);
                            _authHook.Enabled = true;
                            set_Variable("upn", Credential.UserName);
                            // For example, a user with O365China and commands gives
                            // "Connect-ExchangeOnline -userPrincipalName $upn
                            // -ExchangeEnvironmentName O365China -CommandName $exoCommands";
                            // O365Default omits the environment switch.
                            CallScript($"Connect-ExchangeOnline -userPrincipalName $upn{(Environment == ExchangeOnlineEnvironment.O365Default ? "" : $" -ExchangeEnvironmentName {Environment.ToString()}")}{(ImportedCommands.Length > 0 ? " -CommandName $exoCommands" : "")}");
                            set_Variable("upn", null);
                        }
                        else
                            CallScript($"Connect-ExchangeOnline{(Environment == ExchangeOnlineEnvironment.O365Default ? "" : $" -ExchangeEnvironmentName {Environment}")}{(ImportedCommands.Length > 0 ? " -CommandName $exoCommands" : "")}");
                        set_Variable("exoCommands", null);
                        // Set only after a successful connect script.
                        set_Variable("IsEXOV3", true);
                    }
                    catch (Exception ex)
                    {
                        // Appends whatever error text the auth hook callback last stored to the
                        // PowerShell error message.
                        throw new ApplicationException(ex.Message + "\r\n" + _credentialConnectError, ex);
                    }
                    finally
                    {
                        if (_authHook != null)
                            _authHook.Enabled = false;
                    }
                }
                finally
                {
                    // Restores the caller's setting whether or not connecting failed; it was
                    // forced on so a failed connect surfaces as an exception.
                    ThrowInvocationErrors = currentThrow;
                }
                if (Host is not null && Credential is not null)
                {
                    // A writable property takes the credential directly or as a PSCredential; a
                    // read-only property of type NetworkCredential is updated in place; any other
                    // property type is left alone.
                    global::System.Reflection.PropertyInfo p = Host.GetType().GetProperty("Credential");
                    if (p is not null)
                        if (p.CanWrite)
                        {
                            if (p.PropertyType == typeof(NetworkCredential))
                                p.SetValue(Host, Credential);
                            else if (p.PropertyType == typeof(System.Management.Automation.PSCredential))
                                p.SetValue(Host, new System.Management.Automation.PSCredential(Credential.UserName, Credential.SecurePassword));
                        }
                        else
                        {
                            object c = p.GetValue(Host);
                            if (c is NetworkCredential)
                            {
                                ((NetworkCredential)c).UserName = Credential.UserName;
                                ((NetworkCredential)c).Password = Credential.Password;
                            }
                        }
                }
                // Reached only when the connect script did not throw.
                _connected = true;
                if (_authHook != null)
                    _authHook.Enabled = false;
            }
        }

        public void Disconnect()
        {
            CallScript("Disconnect-ExchangeOnline");
            // If the script throws, Connected stays true.
            _connected = false;
        }

        protected override void Dispose(bool disposing)
        {
            if (IsDisposed)
                return;
            if (disposing)
            {
                try
                {
                    // Detaching first stops the host from calling back into this instance; errors
                    // here and from Disconnect are swallowed so base.Dispose always runs.
                    if (_promptChoiceHandler is not null) _promptChoiceEvent.RemoveEventHandler(Host, _promptChoiceHandler);
                    Disconnect();
                }
                catch (Exception)
                {
                }
            }

            base.Dispose(disposing);
        }

        private delegate void d_HostWriteMessage(string message, TraceEventType Category);
        /// <summary>
        /// Filled by the auth hook's error callback during Connect and appended to the message of
        /// the exception Connect throws.
        /// </summary>
        private string _credentialConnectError;
        private void _authHook_AuthError(string errTxt)
        {
            _credentialConnectError = errTxt;
        }

        /// <summary>
        /// Names other than O365Default are passed by name to -ExchangeEnvironmentName, and can
        /// also be selected by an "o365..." entry in the command list, matched case-insensitively.
        /// </summary>
        public enum ExchangeOnlineEnvironment
        {
            O365Default = 0,
            O365USGovGCCHigh = 1,
            O365USGovDod = 2,
            O365GermanyCloud = 3,
            O365China = 4
        }
    }
}
