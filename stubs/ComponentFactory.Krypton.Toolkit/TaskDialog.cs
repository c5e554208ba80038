// Stand-in for the Krypton toolkit (ComponentFactory.Krypton.Toolkit): the task dialog, built from plain WinForms controls.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    /// <summary>
    /// ShowDialog builds a modal form top-down from the instruction, content, radio buttons, common
    /// buttons and footer. After closing, it sets DefaultRadioButton to the radio left checked.
    /// </summary>
    [Flags] public enum TaskDialogButtons { OK = 1, Yes = 2, Cancel = 8 }

    public class KryptonTaskDialogCommand : Component
    {
        public string Text { get; set; }
        public string ExtraText { get; set; }
    }

    public class KryptonTaskDialog : Component
    {
        public string WindowTitle { get; set; }
        public string MainInstruction { get; set; }
        public string Content { get; set; }
        public string FooterText { get; set; }
        /// <summary>
        /// Stored but never shown, unlike Krypton's dialog, which displays the icon.
        /// </summary>
        public MessageBoxIcon Icon { get; set; }
        public TaskDialogButtons CommonButtons { get; set; }
        public List<KryptonTaskDialogCommand> RadioButtons { get; } = new List<KryptonTaskDialogCommand>();
        public KryptonTaskDialogCommand DefaultRadioButton { get; set; }

        public DialogResult ShowDialog() => ShowDialog(null);

        public DialogResult ShowDialog(IWin32Window owner)
        {
            using (var f = new Form { Text = WindowTitle, FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false, MaximizeBox = false, StartPosition = FormStartPosition.CenterParent, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink })
            {
                var flow = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, AutoSize = true, Padding = new Padding(10) };
                foreach (var t in new[] { MainInstruction, Content })
                    if (!string.IsNullOrEmpty(t)) flow.Controls.Add(new Label { Text = t, AutoSize = true, MaximumSize = new Size(450, 0), Margin = new Padding(3, 3, 3, 9) });
                var radios = new Dictionary<RadioButton, KryptonTaskDialogCommand>();
                foreach (var c in RadioButtons)
                {
                    var r = new RadioButton { Text = c.Text, AutoSize = true, Checked = c == DefaultRadioButton };
                    radios[r] = c; flow.Controls.Add(r);
                }
                var buttons = new FlowLayoutPanel { AutoSize = true, Anchor = AnchorStyles.Right };
                foreach (var (flag, res) in new[] { (TaskDialogButtons.OK, DialogResult.OK), (TaskDialogButtons.Yes, DialogResult.Yes), (TaskDialogButtons.Cancel, DialogResult.Cancel) })
                    if ((CommonButtons & flag) != 0) buttons.Controls.Add(new Button { Text = flag.ToString(), DialogResult = res });
                flow.Controls.Add(buttons);
                if (!string.IsNullOrEmpty(FooterText)) flow.Controls.Add(new Label { Text = FooterText, AutoSize = true, MaximumSize = new Size(450, 0) });
                f.Controls.Add(flow);
                if (buttons.Controls.Count > 0) f.AcceptButton = (IButtonControl)buttons.Controls[0];
                var result = f.ShowDialog(owner);
                foreach (var kv in radios) if (kv.Key.Checked) DefaultRadioButton = kv.Value;
                return result;
            }
        }
    }
}
