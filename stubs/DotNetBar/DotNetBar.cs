// Stand-in for the DevComponents DotNetBar controls (namespace DevComponents.DotNetBar): plain Windows
// Forms controls that keep the values the designer sets, written from the callers in this project.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public enum eDotNetBarStyle { Office2007, StyleManagerControlled }
    public enum eColorSchemePart { None, PanelBackground, PanelBackground2, PanelBorder, PanelText }
    public enum eStyleBorderType { None, Solid }
    public enum eCornerType { Square, Rounded }
    public enum eStyleTextAlignment { Near, Center, Far }
    public enum eButtonColor { OrangeWithBackground }
    public enum eCheckBoxStyle { CheckBox, RadioButton }

    /// <summary>Appearance values set by the designer; stored only.</summary>
    public class ElementStyle
    {
        public string Class { get; set; }
        public eColorSchemePart BackColorSchemePart { get; set; }
        public eColorSchemePart BackColor2SchemePart { get; set; }
        public int BackColorGradientAngle { get; set; }
        public eColorSchemePart BorderColorSchemePart { get; set; }
        public eStyleBorderType BorderBottom { get; set; }
        public eStyleBorderType BorderLeft { get; set; }
        public eStyleBorderType BorderRight { get; set; }
        public eStyleBorderType BorderTop { get; set; }
        public int BorderBottomWidth { get; set; }
        public int BorderLeftWidth { get; set; }
        public int BorderRightWidth { get; set; }
        public int BorderTopWidth { get; set; }
        public int CornerDiameter { get; set; }
        public eCornerType CornerType { get; set; }
        public eColorSchemePart TextColorSchemePart { get; set; }
        public eStyleTextAlignment TextLineAlignment { get; set; }
    }

    /// <summary>
    /// An empty form, so it looks and behaves as a plain Form here, where DotNetBar's
    /// Office2007Form paints its own Office 2007 styled frame.
    /// </summary>
    public class Office2007Form : Form
    {
    }

    public class ButtonX : Button
    {
        /// <summary>
        /// Only stored and never read: the button paints as a plain Button, where DotNetBar's
        /// ButtonX paints itself in the chosen colour table.
        /// </summary>
        public eButtonColor ColorTable { get; set; }
    }

    public class LabelX : Label
    {
        private readonly ElementStyle backgroundStyle = new ElementStyle();

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ElementStyle BackgroundStyle { get { return backgroundStyle; } }
    }

    /// <summary>
    /// Each overload only forwards to MessageBox.Show, so the box has the system's look rather than
    /// DotNetBar's styled message box.
    /// </summary>
    public static class MessageBoxEx
    {
        public static DialogResult Show(string text)
        {
            return MessageBox.Show(text);
        }

        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return MessageBox.Show(text, caption, buttons, icon);
        }

        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return MessageBox.Show(owner, text, caption, buttons, icon);
        }
    }

    /// <summary>
    /// Shows the text set for a control as a small yellow window over that control; the window closes
    /// by itself after AutoCloseTimeOut seconds, or when clicked, even after this component is disposed.
    /// </summary>
    public class BalloonTip : Component
    {
        private readonly System.Collections.Generic.Dictionary<Control, string> texts =
            new System.Collections.Generic.Dictionary<Control, string>();

        public int AutoCloseTimeOut { get; set; }

        public void SetBalloonText(Control control, string text)
        {
            texts[control] = text;
        }

        public void ShowBalloon(Control control)
        {
            string text;
            if (!texts.TryGetValue(control, out text) || string.IsNullOrEmpty(text))
                return;
            Form balloon = new PopupWindow(SystemColors.Info, AutoCloseTimeOut);
            Label label = new Label { Text = text, AutoSize = true, Padding = new Padding(6), ForeColor = SystemColors.InfoText };
            label.Click += delegate { balloon.Close(); };
            balloon.Click += delegate { balloon.Close(); };
            balloon.Controls.Add(label);
            balloon.ClientSize = label.PreferredSize;
            balloon.Location = control.PointToScreen(new Point(16, 16));
            balloon.Show();
        }
    }

    /// <summary>A borderless top-most window that does not take the focus and closes after a time.</summary>
    internal class PopupWindow : Form
    {
        private readonly Timer closeTimer = new Timer();

        public PopupWindow(Color backColor, int seconds)
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            TopMost = true;
            StartPosition = FormStartPosition.Manual;
            BackColor = backColor;
            closeTimer.Interval = System.Math.Max(1, seconds) * 1000;
            closeTimer.Tick += delegate { Close(); };
        }

        protected override bool ShowWithoutActivation { get { return true; } }

        protected override void OnShown(System.EventArgs e)
        {
            base.OnShown(e);
            closeTimer.Start();
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            closeTimer.Dispose();
            base.OnFormClosed(e);
        }
    }
}
