// Stand-in for the DevComponents DotNetBar controls (namespaces DevComponents.DotNetBar.Controls and
// DevComponents.Editors): plain Windows Forms controls written from the callers in this project.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace DevComponents.DotNetBar.Controls
{
    public enum eDesktopAlertColor { Default, Orange }
    public enum eAlertPosition { TopLeft, TopRight, BottomLeft, BottomRight }

    public class TextBoxX : TextBox
    {
        private readonly ElementStyle border = new ElementStyle();

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ElementStyle Border { get { return border; } }
    }

    /// <summary>A combo box that draws its items by their text, ComboItem ones included.</summary>
    public class ComboBoxEx : ComboBox
    {
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            if (e.Index >= 0)
                TextRenderer.DrawText(e.Graphics, GetItemText(Items[e.Index]), e.Font, e.Bounds, e.ForeColor,
                    TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
            e.DrawFocusRectangle();
            base.OnDrawItem(e);
        }
    }

    /// <summary>
    /// A check box; with CheckBoxStyle RadioButton, checking it unchecks the other radio-style boxes in
    /// the same parent, and a click on it while checked leaves it checked.
    /// </summary>
    public class CheckBoxX : CheckBox
    {
        private readonly ElementStyle backgroundStyle = new ElementStyle();

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ElementStyle BackgroundStyle { get { return backgroundStyle; } }

        public eDotNetBarStyle Style { get; set; }
        public eCheckBoxStyle CheckBoxStyle { get; set; }
        public object CheckValue { get; set; }

        protected override void OnCheckedChanged(EventArgs e)
        {
            if (Checked && CheckBoxStyle == eCheckBoxStyle.RadioButton && Parent != null)
            {
                foreach (Control sibling in Parent.Controls)
                {
                    CheckBoxX other = sibling as CheckBoxX;
                    if (other != null && other != this && other.CheckBoxStyle == eCheckBoxStyle.RadioButton)
                        other.Checked = false;
                }
            }
            base.OnCheckedChanged(e);
        }

        protected override void OnClick(EventArgs e)
        {
            if (CheckBoxStyle == eCheckBoxStyle.RadioButton && Checked)
                return;
            base.OnClick(e);
        }
    }

    /// <summary>
    /// A panel that draws its Text as a caption over a border; the controls added to it are placed in
    /// an inner panel below the caption.
    /// </summary>
    public class GroupPanel : Panel
    {
        private readonly Panel content = new ContentPanel { Dock = DockStyle.Fill, BackColor = Color.Transparent };
        private readonly ElementStyle style = new ElementStyle();
        private readonly ElementStyle styleMouseDown = new ElementStyle();
        private readonly ElementStyle styleMouseOver = new ElementStyle();

        public GroupPanel()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            Controls.Add(content);
            Padding = new Padding(2, Font.Height + 4, 2, 2);
        }

        public Color CanvasColor { get; set; }
        public eDotNetBarStyle ColorSchemeStyle { get; set; }
        public Color DisabledBackColor { get; set; }
        public bool DrawTitleBox { get; set; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ElementStyle Style { get { return style; } }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ElementStyle StyleMouseDown { get { return styleMouseDown; } }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ElementStyle StyleMouseOver { get { return styleMouseOver; } }

        [Browsable(true), EditorBrowsable(EditorBrowsableState.Always)]
        public override string Text
        {
            get { return base.Text; }
            set { base.Text = value; Invalidate(); }
        }

        protected override ControlCollection CreateControlsInstance()
        {
            return new GroupControls(this);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int captionHeight = Padding.Top - 2;
            using (Pen pen = new Pen(Color.FromArgb(101, 147, 207)))
            using (Brush caption = new SolidBrush(Color.FromArgb(221, 231, 238)))
            {
                Rectangle bounds = new Rectangle(0, 0, Width - 1, Height - 1);
                e.Graphics.FillRectangle(caption, 0, 0, Width, captionHeight);
                e.Graphics.DrawRectangle(pen, bounds);
                e.Graphics.DrawLine(pen, 0, captionHeight, Width, captionHeight);
            }
            TextRenderer.DrawText(e.Graphics, Text, Font, new Rectangle(4, 0, Width - 8, captionHeight),
                Color.FromArgb(21, 66, 139), TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
        }

        /// <summary>
        /// The inner panel. The designer's code adds the children before it sizes the group, and the form
        /// scales them all later: until the panel is shown its children keep the places they are given, and
        /// their anchors are measured then, against its size at that time.
        /// </summary>
        private class ContentPanel : Panel
        {
            protected override void OnLayout(LayoutEventArgs levent)
            {
                if (IsHandleCreated)
                    base.OnLayout(levent);
            }

            protected override void OnHandleCreated(EventArgs e)
            {
                SuspendLayout();
                ResumeLayout(false);
                base.OnHandleCreated(e);
            }
        }

        private class GroupControls : ControlCollection
        {
            private readonly GroupPanel owner;

            public GroupControls(GroupPanel owner) : base(owner)
            {
                this.owner = owner;
            }

            public override void Add(Control value)
            {
                if (value == owner.content)
                    base.Add(value);
                else
                    owner.content.Controls.Add(value);
            }
        }
    }

    public class AlertClosedEventArgs : EventArgs
    {
        public AlertClosedEventArgs(long alertId)
        {
            AlertId = alertId;
        }

        public long AlertId { get; private set; }
    }

    /// <summary>
    /// A small window with an image and a text in a corner of the screen for a number of seconds; a click
    /// on it calls the click handler with the alert's id and closes it. Every close raises AlertClosed.
    /// </summary>
    public static class DesktopAlert
    {
        public static event EventHandler<AlertClosedEventArgs> AlertClosed;

        public static void Show(string text, Image image, eDesktopAlertColor color, eAlertPosition position,
            int seconds, long alertId, Action<long> clickHandler)
        {
            Color back = color == eDesktopAlertColor.Orange ? Color.FromArgb(255, 205, 140) : Color.FromArgb(227, 239, 255);
            Form alert = new PopupWindow(back, seconds) { ClientSize = new Size(320, 90) };
            PictureBox picture = new PictureBox { Image = image, SizeMode = PictureBoxSizeMode.Zoom, Bounds = new Rectangle(8, 13, 64, 64) };
            Label label = new Label { Text = text, Bounds = new Rectangle(80, 8, 232, 74), TextAlign = ContentAlignment.MiddleLeft };
            alert.Controls.Add(picture);
            alert.Controls.Add(label);
            EventHandler clicked = delegate
            {
                if (clickHandler != null)
                    clickHandler(alertId);
                alert.Close();
            };
            alert.Click += clicked;
            picture.Click += clicked;
            label.Click += clicked;
            alert.FormClosed += delegate
            {
                EventHandler<AlertClosedEventArgs> handler = AlertClosed;
                if (handler != null)
                    handler(alert, new AlertClosedEventArgs(alertId));
            };
            Rectangle area = Screen.PrimaryScreen.WorkingArea;
            int x = position == eAlertPosition.TopLeft || position == eAlertPosition.BottomLeft ? area.Left + 8 : area.Right - alert.Width - 8;
            int y = position == eAlertPosition.TopLeft || position == eAlertPosition.TopRight ? area.Top + 8 : area.Bottom - alert.Height - 8;
            alert.Location = new Point(x, y);
            alert.Show();
        }
    }
}

namespace DevComponents.Editors
{
    /// <summary>An item of a ComboBoxEx, shown by its Text.</summary>
    public class ComboItem
    {
        public string Text { get; set; }

        public override string ToString()
        {
            return Text;
        }
    }
}
