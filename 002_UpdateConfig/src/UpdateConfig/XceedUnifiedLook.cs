/*
 * Docks a control into a new white form with a Verdana font and an 8-pixel padding, sizes it, and
 * sets its title.
 */
using System.Drawing;
using System.Windows.Forms;

namespace UpdateConfig
{
	public class XceedUnifiedLook
	{
		public static Form GetStartUpForm(Control userControl, string title)
		{
			userControl.Dock = DockStyle.Fill;
			Form startUpForm = new Form();
			startUpForm.SuspendLayout();
			startUpForm.BackColor = Color.White;
			startUpForm.ForeColor = Color.Black;
			startUpForm.Controls.Add(userControl);
			startUpForm.StartPosition = FormStartPosition.WindowsDefaultLocation;
			startUpForm.DockPadding.All = 8;
			startUpForm.Font = new Font("Verdana", 8.25f);
			// 800 + 8 + 8 by 574 + 8 + 8 gives an 816 by 590 client area. The outer Size read next
			// includes the frame, so MinimumSize stops the form shrinking below its starting size.
			startUpForm.ClientSize = new Size(800 + startUpForm.DockPadding.Left + startUpForm.DockPadding.Right,
				574 + startUpForm.DockPadding.Top + startUpForm.DockPadding.Bottom);

			startUpForm.MinimumSize = startUpForm.Size;
			startUpForm.Text = title;
			startUpForm.ResumeLayout(false);
			return startUpForm;
		}
	}
}
