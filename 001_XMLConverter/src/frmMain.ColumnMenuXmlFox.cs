/*
 * Keeps column header menu labels in step with the grid before a menu opens, and hands an XML file
 * picked in an open dialog to an external program whose path is read from the registry. Both
 * handlers catch every exception. The column handler discards it silently. The launch handler
 * instead shows an install notice and can open the product site. Two small value structs also hold
 * display settings for a control.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;
using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace XMLConverter
{
	public partial class frmMain : Form
	{
		/// <summary>
		/// Before the column menu opens, menuColumn4 is labelled from the clicked column's Frozen
		/// flag. Then each column's header menu has item 4 labelled from the "[Unique]" marker and
		/// item 5 enabled to match btnFilter.
		/// </summary>
		private void ColumnContextMenu_Opening(object sender, EventArgs e)
		{
			try
			{
				checked
				{
					DataGridView dataGridView = this.DataGridView1;
					if (dataGridView.Columns[this.clickedColumn].Frozen)
					{
						this.menuColumn4.Text = "Defreeze Column";
					}
					else
					{
						this.menuColumn4.Text = "Freeze Column";
					}
					foreach (DataGridViewColumn item in dataGridView.Columns)
					{
						DataGridViewColumn dataGridViewColumn = item;
						// InStr is 1-based and returns 0 when the text is absent, so any value
						// above 0 means the marker is present. For example, "Name [Unique]" gives
						// 6.
						if (Strings.InStr(dataGridViewColumn.HeaderText, "[Unique]") > 0)
						{
							// Items[4] and Items[5] need at least six items on every header menu.
							// A header without a menu, or with fewer items, throws here, and the
							// catch below ends the loop.
							dataGridViewColumn.HeaderCell.ContextMenuStrip.Items[4].Text = "Remove uniqueness";
						}
						else
						{
							dataGridViewColumn.HeaderCell.ContextMenuStrip.Items[4].Text = "Unique Rows Only";
						}
						dataGridViewColumn.HeaderCell.ContextMenuStrip.Items[5].Enabled = this.btnFilter.Enabled;
					}
				}
			}
			catch (Exception moduleExceptionProxy)
			{
				// The error is recorded and cleared at once, so a failure only stops the remaining
				// updates and no message is shown.
				ProjectData.SetProjectError(moduleExceptionProxy);
				ProjectData.ClearProjectError();
			}
		}

		private void OpenInXmlFoxAdvance_Click(object sender, EventArgs e)
		{
			this.lblStatus.Text = "Open XML file to convert";
			this.StatusStrip1.Refresh();
			string text;
			try
			{
				checked
				{
					// OpenSubKey returns null for a missing key, so the next call throws. The
					// catch then handles a missing key exactly like any other failure to read the
					// path.
					text = Conversions.ToString(Registry.LocalMachine.OpenSubKey("SOFTWARE").OpenSubKey("DrareRen").OpenSubKey("XMLFoxAdvance")
						.GetValue("rootDir"));
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				if (MessageBox.Show("By using XMLFox Advance you can output data to several other data format files that allows you export XML file to the following data files: TXT; convert into CSV (Comma Separated Value) file, convert into HTML page, create MS Access database, and create Excel file.\n\nSorry, you do not have XMLFox Advance installed on your computer. Click 'Ok' to open product-site.example web site for more information.", "XMLFox Advance interface error", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk)== DialogResult.OK)
				{
					try
					{
						Process.Start("http://www.product-site.example");
					}
					catch (Exception moduleExceptionProxy)
					{
						ProjectData.SetProjectError(moduleExceptionProxy);
						MessageBox.Show("Internet connection problem!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						ProjectData.ClearProjectError();
					}
				}
				ProjectData.ClearProjectError();
				// Returning here skips the file dialog whenever the program path could not be
				// read.
				return;
			}
			try
			{
				this.dlgOpen.Title = "Open XML to convert";
				this.dlgOpen.CheckFileExists = true;
				this.dlgOpen.Filter = "XML Files (*.xml)|*.xml";
				DialogResult dialogResult = this.dlgOpen.ShowDialog();
				this.dlgOpen.Dispose();
				if (dialogResult == DialogResult.OK)
				{
					this.lblStatus.Text = "Just click F5 in XMLFox Advance interface to convert XML";
					this.StatusStrip1.Refresh();
					// The file name is quoted so paths with spaces stay one argument. With Wait
					// false the call returns at once. A failed launch lands in the catch below and
					// shows the same install notice.
					Interaction.Shell(text + " \"" + this.dlgOpen.FileName + "\"", AppWinStyle.NormalFocus, false, -1);
				}
			}
			catch (Exception moduleExceptionProxy2)
			{
				ProjectData.SetProjectError(moduleExceptionProxy2);
				if (MessageBox.Show("By using XMLFox Advance you can output data to several other data format files that allows you export XML file to the following data files: TXT; convert into CSV (Comma Separated Value) file, convert into HTML page, create MS Access database, and create Excel file.\n\nSorry, you do not have XMLFox Advance installed on your computer. Click 'Ok' to open product-site.example web site for more information.", "XMLFox Advance interface error", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) == DialogResult.OK)
				{
					try
					{
						Process.Start("http://www.product-site.example");
					}
					catch (Exception moduleExceptionProxy3)
					{
						ProjectData.SetProjectError(moduleExceptionProxy3);
						MessageBox.Show("Internet connection problem!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						ProjectData.ClearProjectError();
					}
				}
				ProjectData.ClearProjectError();
			}
		}

		public struct Acura
		{
			public string Text;

			public Color BackColor;

			public Color ForeColor;

			public bool Enabled;

			public int Width;

			public int Height;

			public bool Visible;

			public Acura(string String1)
			{
				// Assigning default first gives every field a value before the constructor
				// returns. Only Text is set afterwards, so colors stay empty, flags false and
				// sizes zero.
				this = default(Acura);
				Text = String1;
			}
		}

		private struct NumberItem
		{
			public int Text;

			public Color BackColor;

			public Color ForeColor;

			public bool Enabled;

			public int Width;

			public int Height;

			public bool Visible;

			public NumberItem(int String1)
			{
				// Same zeroing as Acura, except that Text holds an int.
				this = default(NumberItem);
				Text = String1;
			}
		}
	}
}
