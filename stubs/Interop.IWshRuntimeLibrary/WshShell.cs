// Stand-in for the Windows Script Host COM interop (IWshRuntimeLibrary): special folders from the OS, and shortcuts saved as small text files holding their target and arguments.
using System;
using System.IO;

namespace IWshRuntimeLibrary
{
    public interface IWshCollection { object Item(ref object index); }

    public interface IWshShortcut
    {
        string TargetPath { get; set; }
        int WindowStyle { get; set; }
        string Description { get; set; }
        string WorkingDirectory { get; set; }
        string IconLocation { get; set; }
        string Arguments { get; set; }
        void Save();
    }

    public class WshShell
    {
        class Folders : IWshCollection
        {
            public object Item(ref object index) =>
                Environment.GetFolderPath((Environment.SpecialFolder)Enum.Parse(typeof(Environment.SpecialFolder), index.ToString(), true));
        }

        class Shortcut : IWshShortcut
        {
            readonly string path;
            public Shortcut(string path) { this.path = path; }
            public string TargetPath { get; set; }
            public int WindowStyle { get; set; }
            public string Description { get; set; }
            public string WorkingDirectory { get; set; }
            public string IconLocation { get; set; }
            public string Arguments { get; set; }
            /// <summary>
            /// Writes three text lines (target with arguments, working folder, description) and
            /// drops WindowStyle and IconLocation, unlike Windows Script Host, which saves a binary
            /// .lnk shortcut.
            /// </summary>
            public void Save() => File.WriteAllLines(path, new[] { TargetPath + " " + Arguments, WorkingDirectory, Description });
        }

        public IWshCollection SpecialFolders { get; } = new Folders();
        public object CreateShortcut(string pathLink) => new Shortcut(pathLink);
    }
}
