// Stand-in for the code editor control (ICSharpCode.TextEditor): a plain multiline TextBox holding the text; highlighting modes are only stored.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using ICSharpCode.TextEditor.Document;

namespace ICSharpCode.TextEditor
{
    /// <summary>
    /// Wraps one multiline TextBox and passes Text, read-only state and TextChanged through to it.
    /// SetHighlighting and added syntax-mode providers are only stored, so no text is coloured,
    /// unlike ICSharpCode's editor, which highlights syntax.
    /// </summary>
    public class TextEditorControl : UserControl
    {
        private string _highlighting;

        public TextEditorControl()
        {
            ActiveTextAreaControl.TextArea.TextChanged += (s, e) => OnTextChanged(e);
            Controls.Add(ActiveTextAreaControl.TextArea);
        }

        public TextAreaControl ActiveTextAreaControl { get; } = new TextAreaControl();
        public override string Text { get => ActiveTextAreaControl.TextArea.Text; set => ActiveTextAreaControl.TextArea.Text = value; }
        public bool IsReadOnly { get => ActiveTextAreaControl.TextArea.ReadOnly; set => ActiveTextAreaControl.TextArea.ReadOnly = value; }
        public void SetHighlighting(string name) => _highlighting = name;
    }

    public class TextAreaControl
    {
        public TextArea TextArea { get; } = new TextArea();
    }

    public class TextArea : TextBox
    {
        public TextArea()
        {
            Multiline = true; AcceptsTab = true; WordWrap = false; ScrollBars = ScrollBars.Both;
            Dock = DockStyle.Fill; Font = new Font(FontFamily.GenericMonospace, 9f);
            ClipboardHandler = new ClipboardHandler(this);
        }

        public ClipboardHandler ClipboardHandler { get; }
    }

    public class ClipboardHandler
    {
        private readonly TextArea _area;
        internal ClipboardHandler(TextArea area) => _area = area;
        public void SelectAll(object sender, EventArgs e) => _area.SelectAll();
    }
}

namespace ICSharpCode.TextEditor.Document
{
    public interface ISyntaxModeFileProvider
    {
        ICollection<SyntaxMode> SyntaxModes { get; }
        XmlTextReader GetSyntaxModeFile(SyntaxMode syntaxMode);
        void UpdateSyntaxModeList();
    }

    public class SyntaxMode
    {
        public string Name { get; private set; }

        public static List<SyntaxMode> GetSyntaxModes(Stream xmlSyntaxModeStream) =>
            XDocument.Load(xmlSyntaxModeStream).Descendants("Mode").Select(m => new SyntaxMode { Name = (string)m.Attribute("name") }).ToList();
    }

    public class HighlightingManager
    {
        private readonly List<ISyntaxModeFileProvider> _providers = new List<ISyntaxModeFileProvider>();
        public static HighlightingManager Manager { get; } = new HighlightingManager();
        public void AddSyntaxModeFileProvider(ISyntaxModeFileProvider provider) => _providers.Add(provider);
    }
}
