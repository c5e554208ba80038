// Stand-in for PowerShell's host interfaces (System.Management.Automation.Host) that the suite's hosts derive from.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Security;

namespace System.Management.Automation.Host
{
    public abstract class PSHost
    {
        public abstract CultureInfo CurrentCulture { get; }
        public abstract CultureInfo CurrentUICulture { get; }
        public abstract Guid InstanceId { get; }
        public abstract string Name { get; }
        public abstract PSHostUserInterface UI { get; }
        public abstract Version Version { get; }
        public abstract void EnterNestedPrompt();
        public abstract void ExitNestedPrompt();
        public abstract void NotifyBeginApplication();
        public abstract void NotifyEndApplication();
        public abstract void SetShouldExit(int exitCode);
    }

    public abstract class PSHostUserInterface
    {
        public abstract PSHostRawUserInterface RawUI { get; }
        public abstract Dictionary<string, PSObject> Prompt(string caption, string message, Collection<FieldDescription> descriptions);
        public abstract int PromptForChoice(string caption, string message, Collection<ChoiceDescription> choices, int defaultChoice);
        public abstract PSCredential PromptForCredential(string caption, string message, string userName, string targetName);
        public abstract PSCredential PromptForCredential(string caption, string message, string userName, string targetName, PSCredentialTypes allowedCredentialTypes, PSCredentialUIOptions options);
        public abstract string ReadLine();
        public abstract SecureString ReadLineAsSecureString();
        public abstract void Write(string value);
        public abstract void Write(ConsoleColor foregroundColor, ConsoleColor backgroundColor, string value);
        public abstract void WriteLine(string value);
        public abstract void WriteDebugLine(string message);
        public abstract void WriteErrorLine(string value);
        public abstract void WriteProgress(long sourceId, ProgressRecord record);
        public abstract void WriteVerboseLine(string message);
        public abstract void WriteWarningLine(string message);
    }

    public abstract class PSHostRawUserInterface
    {
        public abstract ConsoleColor BackgroundColor { get; set; }
        public abstract ConsoleColor ForegroundColor { get; set; }
        public abstract Size BufferSize { get; set; }
        public abstract Coordinates CursorPosition { get; set; }
        public abstract int CursorSize { get; set; }
        public abstract bool KeyAvailable { get; }
        public abstract Size MaxPhysicalWindowSize { get; }
        public abstract Size MaxWindowSize { get; }
        public abstract Coordinates WindowPosition { get; set; }
        public abstract Size WindowSize { get; set; }
        public abstract string WindowTitle { get; set; }
        public abstract void FlushInputBuffer();
        public abstract BufferCell[,] GetBufferContents(Rectangle rectangle);
        public abstract KeyInfo ReadKey(ReadKeyOptions options);
        public abstract void ScrollBufferContents(Rectangle source, Coordinates destination, Rectangle clip, BufferCell fill);
        public abstract void SetBufferContents(Coordinates origin, BufferCell[,] contents);
        public abstract void SetBufferContents(Rectangle rectangle, BufferCell fill);
    }

    /// <summary>
    /// These structs expose bare public fields and have no constructors. PowerShell's own
    /// Coordinates, Size, Rectangle, BufferCell and KeyInfo are structs with properties and
    /// constructors.
    /// </summary>
    public struct Coordinates { public int X, Y; }
    public struct Size { public int Width, Height; }
    public struct Rectangle { public int Left, Top, Right, Bottom; }
    public struct BufferCell { public char Character; public ConsoleColor ForegroundColor, BackgroundColor; }
    public struct KeyInfo { public int VirtualKeyCode; public char Character; public bool KeyDown; }
    [Flags] public enum ReadKeyOptions { AllowCtrlC = 1, NoEcho = 2, IncludeKeyDown = 4, IncludeKeyUp = 8 }

    public sealed class ChoiceDescription
    {
        /// <summary>
        /// The label is stored without any check here, whereas PowerShell's constructor rejects a
        /// null or empty label. HelpMessage also accepts null here, where PowerShell's setter
        /// throws.
        /// </summary>
        public ChoiceDescription(string label) { Label = label; }
        public string Label { get; }
        public string HelpMessage { get; set; } = "";
    }

    public class FieldDescription
    {
        /// <summary>
        /// A null or empty name is accepted here, while PowerShell's FieldDescription constructor
        /// throws for it.
        /// </summary>
        public FieldDescription(string name) { Name = name; }
        public string Name { get; }
    }
}
