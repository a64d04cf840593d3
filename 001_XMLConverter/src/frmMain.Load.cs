/*
 * Prepares the main window on first load by setting menu images and texts, building the six-item
 * column context menu, creating the temp directory and placing the XML view in the right panel.
 * The saved size, panel and position fields are applied only after LoadSettings runs. The welcome
 * dialog is shown modally before the window state and position are restored.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace XMLConverter
{
	public partial class frmMain : Form
	{		
		internal virtual XPButton btnSourceTarget {get;set;}
		/// <summary>
		/// Size, panel, state and position values are applied in FrmMain_Load after LoadSettings,
		/// and a zero value is passed to the controls unchanged.
		/// </summary>
		private int savedHeight;
		private int savedWidth;
		private int savedLeftPanelHeight;
		private int savedLeftPanelWidth;
		private int savedRightPanelWidth;
		private int savedWindowState;
		private int savedTop;
		private int savedLeft;
		
		private void FrmMain_Load(object sender, EventArgs e)
		{
			var imgVar = new ImagingVariables();
			lblStatus.Text = "Please open Data Source first";
			tsmnConvertXML.Image = imgVar.StringImage(imgVar.gifConvert);
			tsmnConvertXML.ImageScaling = ToolStripItemImageScaling.None;
			menuColumn1 = new ToolStripMenuItem();
			menuColumn2 = new ToolStripMenuItem();
			menuColumn3 = new ToolStripMenuItem();
			menuColumn4 = new ToolStripMenuItem();
			menuColumn5 = new ToolStripMenuItem();
			menuColumn6 = new ToolStripMenuItem();
			
			menuColumn.Items.AddRange(new ToolStripItem[] {menuColumn1, menuColumn2, menuColumn3, menuColumn4, menuColumn5, menuColumn6});
			menuColumn1.Text = "Hide Column";
			menuColumn2.Text = "Move Right";
			menuColumn2.Image = imgVar.StringImage(imgVar.gifArwRight);
			menuColumn3.Text = "Move Left";
			menuColumn3.Image = imgVar.StringImage(imgVar.gifArwLeft);
			menuColumn4.Text = "Freeze Column";
			menuColumn4.Image = imgVar.StringImage(imgVar.gifSnowFlk);
			menuColumn5.Text = "Unique Rows Only";
			menuColumn6.Text = "Filter Column";
			menuColumn6.Image = imgVar.StringImage(imgVar.gifFilter);
			// MkDir raises an error when the folder already exists or cannot be made, and the
			// error is recorded and cleared so loading continues either way.
			try
			{
				FileSystem.MkDir(GlobModl.TempDir);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			pnlRight.Visible = true;
			pnlRight.Controls.Add(XMLVw);
			// The view takes the panel's size before the saved panel widths are applied further
			// down.
			XMLVw.cSize = pnlRight.Size;
			ToolStripMenuItem15.Visible = false;
			prgrBar.Visible = false;
			lblPrg.Visible = false;
			
			LoadSettings();
			// The non-short-circuit | evaluates both flags, and if either is set the welcome
			// option is forced on and its menu item is locked.
			if (GlobModl.bConsoleApp | GlobModl.bConsoleAppExprd) {
				ToolStripMenuItem28.Checked = true;
				ToolStripMenuItem28.Enabled = false;
				GlobModl.ShowWelcome = true;
				GlobModl.AnnonceDoNotShow = true;
				if (!GlobModl.AnnonceDoNotShow) {
					var f = new frmBrowser();
					f.htmlUrl = "http://vendor.example/freeMicros.htm";
					f.ShowDialog();
				}
			} else {
				ToolStripMenuItem28.Checked = GlobModl.ShowWelcome;
			}
			
			// set sizes
			Height = savedHeight;
			Width = savedWidth;
			pnlLeft.Height = savedLeftPanelHeight;
			pnlLeft.Width = savedLeftPanelWidth;
			pnlRight.Width = savedRightPanelWidth;
			// finally show welcome
			if (GlobModl.ShowWelcome) {
				var f = new frmFront();
				f.ShowDialog(this);
				f.Dispose();
			}
			// Close runs after the modal welcome dialog returns, yet the remaining lines of this
			// method still execute.
			if (GlobModl.bClose) {
				Close();
			}
			// savedWindowState is cast directly to FormWindowState, so it must hold 0 (Normal),
			// 1 (Minimized) or 2 (Maximized).
			WindowState = (FormWindowState)savedWindowState;
			Top = savedTop;
			Left = savedLeft;
			btnSourceTarget.Visible = false;
		}
	}
}
