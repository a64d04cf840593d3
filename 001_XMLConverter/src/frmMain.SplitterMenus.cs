/*
 * Handlers on the main form for the draggable center splitter and the menu commands. The
 * splitter's mouse handlers share the isSplitting flag: MouseDown sets it, MouseMove follows the
 * cursor only while it is set, and MouseUp clears it, clamps the splitter and lays out both
 * panels, their labels and the two buttons. Most menu handlers show a status message, force a
 * repaint so it appears before blocking work, open a form or external program, then clear the
 * status.
 */
namespace XMLConverter
{
	using Microsoft.VisualBasic;
	using Microsoft.VisualBasic.CompilerServices;
	using Microsoft.Win32;
	using System;
	using System.Diagnostics;
	using System.Windows.Forms;

	public partial class frmMain : Form
	{
		// Methods
		private void spltrCenter_MouseDown(object sender, MouseEventArgs e)
		{
			// Drag mode begins here; MouseMove ignores movement until this flag is set, and
			// MouseUp clears it.
			this.isSplitting = true;
			this.lblStatus.Text = string.Empty;
			this.StatusStrip1.Refresh();
		}

		private void spltrCenter_MouseMove(object sender, MouseEventArgs e)
		{
			if (this.isSplitting)
			{
				// e.X is relative to the splitter itself, so adding it to Left moves the splitter
				// by the cursor's offset; with Left 300 and e.X 5 the splitter moves to 305.
				int num = this.spltrCenter.Left + e.X;
				this.spltrCenter.Left = num;
			}
			this.lblStatus.Text = string.Empty;
			this.StatusStrip1.Refresh();
		}

		private void spltrCenter_MouseUp(object sender, MouseEventArgs e)
		{
			this.isSplitting = false;
			// Keeps the splitter at least 20 pixels from each form edge; when the form is narrower
			// than 40 pixels the second check runs last and leaves Left at 20.
			if ((this.spltrCenter.Left + 20) > this.Width)
			{
				this.spltrCenter.Left = this.Width - 20;
			}
			if ((this.spltrCenter.Left - 20) < 0)
			{
				this.spltrCenter.Left = 20;
			}
			// Panel layout follows from the splitter position; with Width 800 and Left 400,
			// pnlLeft is 399 wide, pnlRight is 800 - 399 - 11 = 390 wide and starts at 402.
			this.pnlLeft.Width = this.spltrCenter.Left - 1;
			this.pnlRight.Width = (this.Width - this.pnlLeft.Width) - 11;
			this.lblSource.Width = this.pnlLeft.Width;
			this.lblTarget.Width = this.pnlRight.Width;
			this.pnlRight.Left = this.pnlLeft.Width + 3;
			this.lblTarget.Left = this.pnlRight.Left;
			this.savedWidth = this.Width;
			this.savedLeftPanelWidth = this.pnlLeft.Width;
			this.savedRightPanelWidth = this.pnlRight.Width;
			this.btnLeft.Left = this.spltrCenter.Left - 15;
			// Puts the right button 15 pixels left of the client edge by subtracting both border
			// widths on each side from the form width.
			this.btnRght.Left = ((this.Width - (SystemInformation.BorderSize.Width * 2)) - (SystemInformation.FrameBorderSize.Width * 2)) - 15;
			this.lblStatus.Text = string.Empty;
			this.StatusStrip1.Refresh();
		}

		private void mnuAbout_Click(object sender, EventArgs e)
		{
			new frmAbout().Show();
			this.lblStatus.Text = string.Empty;
			this.StatusStrip1.Refresh();
		}

		private void mnuDtd_Click(object sender, EventArgs e)
		{
			// targetExt is set before CreateDtdFor runs; when hiddenPane is 2 the handler then
			// simulates a click on btnSourceTarget.
			this.targetExt = "dtd";
			this.CreateDtdFor("");
			if (this.hiddenPane == 2)
			{
				this.btnSourceTarget.PerformClick();
			}
		}

		private void mnuExit_Click(object sender, EventArgs e)
		{
			this.Close();
		}

		private void mnuHelp_Click(object sender, EventArgs e)
		{
			// Refresh is needed because the handler runs on the UI thread, so the label would not
			// repaint before the blocking call.
			this.lblStatus.Text = "Call Help system";
			this.StatusStrip1.Refresh();
			new HelpSystem().Activate(0);
			this.lblStatus.Text = string.Empty;
			this.StatusStrip1.Refresh();
		}

		private void mnuOptions_Click(object sender, EventArgs e)
		{
			this.lblStatus.Text = "Options dialog";
			this.StatusStrip1.Refresh();
			new frmOptions().Show();
			this.lblStatus.Text = string.Empty;
			this.StatusStrip1.Refresh();
		}

		private void mnuXmlFox_Click(object sender, EventArgs e)
		{
			this.lblStatus.Text = "Call XMLFox Advance interface";
			this.StatusStrip1.Refresh();
			string objectValue;
			string str = "You can create valid well-formed XML documents and/or XSD Schemas by using DrareRen XMLFox Advance editor.\n\nXMLFox Advance is an XML/XSD editing and validation tool.\n\nSorry, you do not have XMLFox Advance installed on your computer. Click 'Ok' to open www.xmltools.example web site for more information.";
			try
			{
				// Any missing key in the chain returns null, and the next OpenSubKey call throws,
				// which lands in the catch below just like a missing value.
				objectValue = Conversions.ToString(Registry.LocalMachine.OpenSubKey("SOFTWARE").OpenSubKey("DrareRen").OpenSubKey("XMLFoxAdvance").GetValue("rootDir"));
			}
			catch (Exception exception1)
			{
				ProjectData.SetProjectError(exception1);
				if (MessageBox.Show(str, "XMLFox interface error", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) == DialogResult.OK)
				{
					try
					{
						Process.Start("http://www.xmltools.example");
					}
					catch (Exception exception2)
					{
						ProjectData.SetProjectError(exception2);
						MessageBox.Show("Internet connection problem!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						ProjectData.ClearProjectError();
					}
				}
				ProjectData.ClearProjectError();
				// Returning here skips the status reset at the end, so the status message stays
				// shown.
				return;
			}
			try
			{
				// Runs the path read from the registry; if launching fails, the same prompt offers
				// to open the information page.
				Interaction.Shell(objectValue, AppWinStyle.NormalFocus, false, -1);
			}
			catch (Exception exception4)
			{
				ProjectData.SetProjectError(exception4);
				if (MessageBox.Show(str, "XMLFox Advance interface error", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) == DialogResult.OK)
				{
					try
					{
						Process.Start("http://www.xmltools.example");
					}
					catch (Exception exception6)
					{
						ProjectData.SetProjectError(exception6);
						MessageBox.Show("Internet connection problem!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						ProjectData.ClearProjectError();
					}
				}
				ProjectData.ClearProjectError();
			}
			this.lblStatus.Text = string.Empty;
			this.StatusStrip1.Refresh();
		}

		private void mnuMicros_Click(object sender, EventArgs e)
		{
			this.lblStatus.Text = "Call Micros interface";
			this.StatusStrip1.Refresh();
			// The whole form is repainted as well, not only the status strip, before the new form
			// is shown.
			this.Refresh();
			new frmMicros().Show();
			this.lblStatus.Text = string.Empty;
			this.StatusStrip1.Refresh();
		}

		private void mnuTagSetup_Click(object sender, EventArgs e)
		{
			this.lblStatus.Text = "XML tags Setup interface";
			this.StatusStrip1.Refresh();
			new frmTagSetup().Show();
			this.lblStatus.Text = string.Empty;
			this.StatusStrip1.Refresh();
		}
	}

}
