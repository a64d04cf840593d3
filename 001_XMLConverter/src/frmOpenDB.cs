/*
 * Runs the connection dialog. It loads the last settings from GlobModl and lays out its panels for
 * one of four database types, coded 0 to 3 in GlobModl.dbType. On OK it tests the connection
 * before writing the entered values back. Types 0 to 2 build an OLE DB connection string and open
 * and close a connection as a test. Type 3 instead runs a helper executable beside the program
 * with the fields as arguments, and judges success by whether TEMP.csv appears. Load, the radio
 * handlers and ScanDSN share dbType and repeat the same layout sums, so a change to a control's
 * size must be carried into each formula; callers read ReturnCode, which becomes true only after a
 * successful OK.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System.Drawing;
using Microsoft.VisualBasic;

namespace XMLConverter
{
	public partial class frmOpenDB : System.Windows.Forms.Form
	{

		/// <summary>
		/// Load and Resize handlers are attached before InitializeComponent. ReturnCode starts
		/// false, so any way of closing other than a successful OK reports no connection.
		/// </summary>
		public frmOpenDB() : base()
		{
			Load += new System.EventHandler(frmOpenDB_Load);
			Resize += new System.EventHandler(frmOpenDB_Resize);

			ReturnCode = false;
			BrowseODBC = false;

			InitializeComponent();
		}

		private void frmOpenDB_Load(System.Object sender, System.EventArgs e)
		{

			// rbMySQL is shown only when GlobModl.bConsoleApp is set. Setting each radio's Checked
			// below can raise its CheckedChanged handler, which rewrites dbType and the layout;
			// the lines after this block then set the final layout for the stored type. Types 0 to
			// 3 select rbOracle, rbSQLServer, rbMySQL and rbODBC in turn.
			rbMySQL.Visible = GlobModl.bConsoleApp;
			rbOracle.Checked = GlobModl.dbType == 0;
			rbSQLServer.Checked = GlobModl.dbType == 1;
			rbMySQL.Checked = GlobModl.dbType == 2;
			rbODBC.Checked = GlobModl.dbType == 3;
			// Initial Catalog is enabled for every type above 0 and hidden only for type 3.
			txbxInitCtlg.Enabled = (GlobModl.dbType > 0);
			Label5.Enabled = (GlobModl.dbType > 0);
			txbxInitCtlg.Visible = (GlobModl.dbType != 3);
			chbSaveInfo.Checked = GlobModl.dbSaveInfo;
			chbTrustedConnection.Visible = GlobModl.dbType == 1;
			chbTrustedConnection.Checked = GlobModl.TrustedConnection;
			// Without the save option, every stored connection value is blanked so the fields open
			// empty; -1 is the db_ODBCidx value ScanDSN treats as no DSN to preselect.
			if (!GlobModl.dbSaveInfo)
			{
				GlobModl.db_UserName = "";
				GlobModl.db_Password = "";
				GlobModl.db_ConnStr = "";
				GlobModl.db_InitCtlg = "";
				GlobModl.db_ODBCidx = -1;
				GlobModl.db_SQLstr = "";
				GlobModl.db_ExtProps = "";
			}
			txbxUserName.Text = GlobModl.db_UserName;
			txbxPassword.Text = GlobModl.db_Password;
			txbxConnStr.Text = GlobModl.db_ConnStr;
			txbxInitCtlg.Text = GlobModl.db_InitCtlg;
			RichTextBox1.Text = GlobModl.db_SQLstr;
			txbxExtProps.Text = GlobModl.db_ExtProps;

			// Type 3 shows the DSN list, its label and the query box in place of Initial Catalog;
			// type 1 shows the extended-properties box on the Label6 row.
			Button1.Enabled = GlobModl.dbType == 3;
			Label6.Visible = GlobModl.dbType == 3 || GlobModl.dbType == 1;
			Label7.Visible = GlobModl.dbType == 3;
			RichTextBox1.Top = txbxInitCtlg.Top;
			RichTextBox1.Visible = GlobModl.dbType == 3;
			txbxExtProps.Visible = GlobModl.dbType == 1;
			ListBox1.Visible = GlobModl.dbType == 3;

			// Label4 names what txbxConnStr holds: a table name for type 3, a data source for type
			// 1, and a database otherwise.
			Label4.Text = (GlobModl.dbType == 3 ? "Table Name" : (GlobModl.dbType == 1 ? "Data Source" : "Database")) + ":";


			// Panel2 sits 5 pixels under GroupBox1, and for type 3 also below ListBox1; the form
			// height then adds the bottom panel, the border sizes and the caption. With the
			// designer values, Panel2.Top is 1 + 104 + 5 = 110, or 179 for type 3 once the list's
			// 69 is added. Panel2.Height is 94 + 20 + 5 = 119 for types 0 and 2, 94 + 20 + 25 + 5
			// = 144 for type 1, and 94 + 96 + 5 = 195 for type 3.
			Panel2.Top = GroupBox1.Top + GroupBox1.Height + 5 + (GlobModl.dbType == 3 ? ListBox1.Height : 0);
			Panel2.Height = txbxInitCtlg.Top + (GlobModl.dbType == 3 ? RichTextBox1.Height : txbxInitCtlg.Height + (GlobModl.dbType == 1 ? txbxExtProps.Height + 5 : 0)) + 5;
			Height = Panel2.Top + Panel2.Height + Panel1.Height + SystemInformation.BorderSize.Height + SystemInformation.FrameBorderSize.Height + SystemInformation.Border3DSize.Height + SystemInformation.CaptionHeight;

		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private void btnOk_Click(System.Object sender, System.EventArgs e)
		{
			System.Data.OleDb.OleDbConnection Conn;
			string MSG = "";
			string ConnectionStr = "";
			FileVersionInfo VersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath);
			// AppFolder is the executable path with its original file name removed, tried both as
			// stored and in upper case, so the trailing backslash remains: C:\Tools\Conv.exe with
			// original name Conv.exe gives C:\Tools\. TEMP.csv and the helper are looked up there.
			string AppFolder = Strings.Replace(Strings.Replace(Application.ExecutablePath, VersionInfo.OriginalFilename, "", 1, -1, CompareMethod.Binary), Strings.UCase(VersionInfo.OriginalFilename), "", 1, -1, CompareMethod.Binary);
			string TempFileName = AppFolder + "TEMP.csv";
			string ExeFileName = AppFolder + "SystemXML.exe";
			// For types 0 to 2 the connection string is only built here and is tested in the try
			// block below; type 3 leaves ConnectionStr empty.
			if (GlobModl.dbType == 0)
			{
				ConnectionStr = "Provider=MSDAORA; Data Source=" + txbxConnStr.Text + "; User ID=" + txbxUserName.Text + "; Password=" + txbxPassword.Text + ";";
			}
			else if (GlobModl.dbType == 1)
			{
				// With a trusted connection the user name, password and extended properties are
				// left out, and Windows authentication (SSPI) is requested instead.
				if (GlobModl.TrustedConnection)
				{
					ConnectionStr = "Provider=SQLOLEDB.1;Initial Catalog=" + txbxInitCtlg.Text + ";Data Source=" + txbxConnStr.Text + ";Integrated Security=SSPI";
				}
				else
				{
					ConnectionStr = "Provider=SQLOLEDB.1;Password=" + txbxPassword.Text + ";Persist Security Info=True;User ID=" + txbxUserName.Text + ";Initial Catalog=" + txbxInitCtlg.Text + ";Data Source=" + txbxConnStr.Text + ";Extended Properties='" + txbxExtProps.Text + "';";
				}
			}
			else if (GlobModl.dbType == 2)
			{
				ConnectionStr = "Provider=MySqlProv;Data Source=" + txbxConnStr.Text + ";Integrated Security=;Password=" + txbxPassword.Text + ";User ID=" + txbxUserName.Text + ";Location=" + txbxInitCtlg.Text + ";Extended Properties=";
			}
			else if (GlobModl.dbType == 3)
			{
				//******************************************************************************
				//Check and kill TEMP.CSV
				//******************************************************************************
				//Check Connection
				//******************************************************************************
				try
				{
					// Type 3 is validated before anything runs: the helper executable must exist,
					// a DSN must be selected, and at least one of table name and query must be
					// filled. Any failure shows a message and returns with the dialog still open.
					if (FileSystem.Dir(ExeFileName, FileAttribute.Normal) != "")
					{
						try
						{
							// Deleting TEMP.csv first means a file left by an earlier run cannot
							// be mistaken for this run's output. When no file exists, Kill throws,
							// and the error is cleared and ignored.
							FileSystem.Kill(TempFileName);
						}
						catch (Exception ex)
						{
							ProjectData.SetProjectError(ex);
							ProjectData.ClearProjectError();
						}
						try
						{
							// SelectedItem is null when no DSN is picked, so ToString throws and
							// the catch turns that into the select-a-DSN message; the value itself
							// is not kept.
							string SelectedDSN = ListBox1.SelectedItem.ToString();
						}
						catch (Exception ex)
						{
							ProjectData.SetProjectError(ex);
							System.Windows.Forms.MessageBox.Show("Please select a DSN (Data Source Name).", "ODBC Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
							ProjectData.ClearProjectError();
							return;
						}

						//Check Table Name & SQL Select
						if (txbxConnStr.Text == "" && RichTextBox1.Text == "")
						{
							System.Windows.Forms.MessageBox.Show("'Table Name' and 'Insert query' fields are empty both!" + "\n" + " Please insert Table Name or SQL SELECT statement.", "ODBC Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
							return;
						}
					}
					else
					{
						System.Windows.Forms.MessageBox.Show("Cannot run ODBC connection", "ODBC Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						return;
					}
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					System.Windows.Forms.MessageBox.Show("Cannot run ODBC connection", "ODBC Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
					ProjectData.ClearProjectError();
					return;
				}
			}
			// The old hint text is saved so each failure path can restore it, and Refresh paints
			// the wait message before the blocking work below.
			string OLDstr = Label1.Text;
			Label1.Text = "DATABASE OPENNING. PLEASE WAIT...";
			Label1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
			Label1.BackColor = System.Drawing.SystemColors.ActiveCaption;
			Label1.Refresh();
			try
			{
				if (GlobModl.dbType == 3)
				{
					GlobModl.dbType = 3;
					//*****************************************************************
					//Replace ' ' (space) with [$@!]
					//*****************************************************************
					string ODBCname = Strings.Replace(ListBox1.SelectedItem.ToString(), " ", "$@!", 1, -1, CompareMethod.Binary);
					// Each argument must stay a single token on the helper's command line. Spaces
					// therefore become $@!, and an empty field becomes _$empty$_; for example,
					// sales user is passed as sales$@!user.
					string UserName = txbxUserName.Text == "" ? "_$empty$_" : Strings.Replace(txbxUserName.Text, " ", "$@!", 1, -1, CompareMethod.Binary);
					string UserPass = txbxPassword.Text == "" ? "_$empty$_" : Strings.Replace(txbxPassword.Text, " ", "$@!", 1, -1, CompareMethod.Binary);
					string TableN = txbxConnStr.Text == "" ? "_$empty$_" : Strings.Replace(txbxConnStr.Text, " ", "$@!", 1, -1, CompareMethod.Binary);
					string SQL_str = RichTextBox1.Text == "" ? "_$empty$_" : Strings.Replace(RichTextBox1.Text, " ", "$@!", 1, -1, CompareMethod.Binary);
					// ExtraParams is AppFolder without its last character, with spaces turned into
					// *: C:\My Tools\ becomes C:\My*Tools.
					string ExtraParams = Strings.Replace(Strings.Mid(AppFolder, 1, Strings.Len(AppFolder) - 1), " ", "*", 1, -1, CompareMethod.Binary);

					// Shell waits for the hidden helper to exit, for at most 1,000,000 ms (about
					// 16.7 minutes). Success is then judged only by whether TEMP.csv exists.
					Interaction.Shell(ExeFileName + " " + ODBCname + " " + UserName + " " + UserPass + " " + TableN + " " + SQL_str + " " + ExtraParams, AppWinStyle.Hide, true, 1000000);
					//Check
					if (FileSystem.Dir(TempFileName, FileAttribute.Normal) == "")
					{
						// The hint label is restored before the message, and the
						// GlobModl.ODBCmemory flag decides which explanation is shown.
						Label1.Text = OLDstr;
						Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption;
						Label1.BackColor = System.Drawing.SystemColors.Control;
						System.Windows.Forms.MessageBox.Show(GlobModl.ODBCmemory ? "Memory is full. Please close XML Converter and run again." : "You have inserted wrong ODBC info.", "ODBC Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						return;
					}
					//*****************************************************************
				}
				else
				{
					// Opening and at once closing the connection serves only as a test; the
					// connection is not kept.
					Conn = new System.Data.OleDb.OleDbConnection(ConnectionStr);
					Conn.Open();
					Conn.Close();
					//***********************************************
					GlobModl.dbType = Convert.ToInt32(Interaction.IIf(rbOracle.Checked, 0, Interaction.IIf(rbMySQL.Checked, 2, 1)));
				}

				// Values are copied to GlobModl only after a test succeeds, so a failed attempt
				// leaves the last good settings in place. The type 0 user name is stored
				// upper-cased and the extended properties are trimmed.
				GlobModl.dbSaveInfo = chbSaveInfo.Checked;
				GlobModl.db_UserName = Interaction.IIf(GlobModl.dbType == 0, Strings.UCase(txbxUserName.Text), txbxUserName.Text).ToString();
				GlobModl.db_Password = txbxPassword.Text;
				GlobModl.db_ConnStr = txbxConnStr.Text;
				GlobModl.db_InitCtlg = txbxInitCtlg.Text;
				GlobModl.db_ODBCidx = ListBox1.SelectedIndex;
				GlobModl.db_SQLstr = RichTextBox1.Text;
				GlobModl.db_ExtProps = Strings.Trim(txbxExtProps.Text);
				GlobModl.TrustedConnection = chbTrustedConnection.Checked;

				// ReturnCode is the only success signal the caller gets; it is set just before
				// Close.
				ReturnCode = true;
				Close();
			}
			catch (Exception ex)
			{
				// The exception text is shown as is, with an install hint appended only when it
				// names the MySqlProv provider. The hint label is restored and the four text boxes
				// are reset to the values last written to GlobModl.
				ProjectData.SetProjectError(ex);
				//*****************************************************
				MSG = ex.Message;
				if (Strings.InStr(MSG, "MySqlProv", CompareMethod.Binary) > 0)
				{
					MSG = "\n" + "You must install MySQL OLEDB connection provider on this PC." + "\n" + "Please refer to MySQL website and download the provider.";
				}
				else
				{
					MSG = "";
				}
				//*****************************************************
				//Connection Problem
				Label1.Text = OLDstr;
				Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption;
				Label1.BackColor = System.Drawing.SystemColors.Control;
				//Restore previous data
				txbxUserName.Text = GlobModl.db_UserName;
				txbxPassword.Text = GlobModl.db_Password;
				txbxConnStr.Text = GlobModl.db_ConnStr;
				txbxInitCtlg.Text = GlobModl.db_InitCtlg;
				Refresh();
				System.Windows.Forms.MessageBox.Show(ex.Message + MSG, "Connection Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// ReturnCode stays false and the text boxes are not copied to GlobModl, though dbType and
		/// TrustedConnection may already have been changed by their own handlers.
		/// </summary>
		private void btnCancel_Click(System.Object sender, System.EventArgs e)
		{
			Close();
		}

		private void btnHelp_Click(System.Object sender, System.EventArgs e)
		{
			HelpSystem h = new HelpSystem();
			h.Activate(9);
		}

		/// <summary>
		/// Enter, Escape and F1 click OK, Cancel and Help. The same three-key mapping is repeated
		/// in the handlers of the other radio buttons and the four text boxes below, so a change
		/// here belongs in each of them.
		/// </summary>
		private void rbOracle_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			if (eventArgs.KeyCode == Keys.Return)
			{
				btnOk.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.Escape)
			{
				btnCancel.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.F1)
			{
				btnHelp.PerformClick();
			}
		}

		private void rbSQLServer_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			if (eventArgs.KeyCode == Keys.Return)
			{
				btnOk.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.Escape)
			{
				btnCancel.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.F1)
			{
				btnHelp.PerformClick();
			}
		}

		private void rbMySQL_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			if (eventArgs.KeyCode == Keys.Return)
			{
				btnOk.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.Escape)
			{
				btnCancel.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.F1)
			{
				btnHelp.PerformClick();
			}
		}

		private void txbxUserName_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			if (eventArgs.KeyCode == Keys.Return)
			{
				btnOk.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.Escape)
			{
				btnCancel.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.F1)
			{
				btnHelp.PerformClick();
			}
		}

		private void txbxPassword_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			if (eventArgs.KeyCode == Keys.Return)
			{
				btnOk.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.Escape)
			{
				btnCancel.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.F1)
			{
				btnHelp.PerformClick();
			}
		}

		private void txbxConnStr_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			if (eventArgs.KeyCode == Keys.Return)
			{
				btnOk.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.Escape)
			{
				btnCancel.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.F1)
			{
				btnHelp.PerformClick();
			}
		}

		private void txbxInitCtlg_KeyDown(System.Object eventSender, System.Windows.Forms.KeyEventArgs eventArgs)
		{
			if (eventArgs.KeyCode == Keys.Return)
			{
				btnOk.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.Escape)
			{
				btnCancel.PerformClick();
			}
			if (eventArgs.KeyCode == Keys.F1)
			{
				btnHelp.PerformClick();
			}
		}

		/// <summary>
		/// Runs when rbOracle is checked or unchecked, and IIf leaves dbType unchanged on uncheck.
		/// Initial Catalog is disabled while this type is checked, and Panel2 ends 5 pixels below
		/// txbxInitCtlg: 94 + 20 + 5 = 119 with the designer values.
		/// </summary>
		private void rbOracle_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			lblMySQL.Visible = false;
				GlobModl.dbType = Convert.ToInt32(Interaction.IIf(rbOracle.Checked, 0, GlobModl.dbType));
				txbxInitCtlg.Enabled = !rbOracle.Checked;
				Label5.Enabled = !rbOracle.Checked;
				Label5.Text = "Initial Catalog:";
				txbxConnStr.Enabled = true;
				//***********************
				txbxInitCtlg.Visible = true;
				//***********************
				Button1.Enabled = false;
				Label6.Visible = false;
				Label7.Visible = false;
				RichTextBox1.Visible = false;
				txbxExtProps.Visible = false;
				ListBox1.Visible = false;
				Label4.Text = "Database:";

				Panel2.Top = GroupBox1.Top + GroupBox1.Height + 5;
				Panel2.Height = txbxInitCtlg.Top + txbxInitCtlg.Height + 5;
				Height = Panel2.Top + Panel2.Height + Panel1.Height + SystemInformation.BorderSize.Height + SystemInformation.FrameBorderSize.Height + SystemInformation.Border3DSize.Height + SystemInformation.CaptionHeight;
		}

		/// <summary>
		/// Shows txbxExtProps under the relabelled Label6 and sizes Panel2 to end below it: 121 +
		/// 20 + 5 = 146 with the designer values. chbTrustedConnection is shown only while this
		/// type is checked.
		/// </summary>
		private void rbSQLServer_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			lblMySQL.Visible = false;
				GlobModl.dbType = Convert.ToInt32(Interaction.IIf(rbSQLServer.Checked, 1, GlobModl.dbType));
				txbxInitCtlg.Enabled = rbSQLServer.Checked;
				Label5.Enabled = rbSQLServer.Checked;
				Label5.Text = "Initial Catalog";
				txbxConnStr.Enabled = true;
				//***********************
				txbxInitCtlg.Visible = true;
				//***********************
				Button1.Enabled = false;
				Label6.Visible = true;
				Label7.Visible = false;
				RichTextBox1.Visible = false;
				txbxExtProps.Visible = true;
				ListBox1.Visible = false;
				chbTrustedConnection.Visible = rbSQLServer.Checked;
				// Clearing the check raises chbTrustedConnection_CheckedChanged, which also resets
				// GlobModl.TrustedConnection and re-enables the credential boxes, so a trusted
				// setting does not carry over to another type.
				if (!chbTrustedConnection.Visible)
				{
					chbTrustedConnection.Checked = false;
				}
				Label4.Text = "Data Source:";
				Label6.Text = "Extended Properties:";

				Panel2.Top = GroupBox1.Top + GroupBox1.Height + 5;
				Panel2.Height = txbxExtProps.Top + txbxExtProps.Height + 5;
				Height = Panel2.Top + Panel2.Height + Panel1.Height + SystemInformation.BorderSize.Height + SystemInformation.FrameBorderSize.Height + SystemInformation.Border3DSize.Height + SystemInformation.CaptionHeight;
		}

		/// <summary>
		/// Acts only when checked. The lblMySQL button is docked to fill Panel2 and covers its
		/// fields with a message; clicking it leaves the dialog.
		/// </summary>
		private void rbMySQL_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			GlobModl.dbType = Convert.ToInt32(Interaction.IIf(rbMySQL.Checked, 2, GlobModl.dbType));
			if (rbMySQL.Checked)
			{
				lblMySQL.Visible = true;
				lblMySQL.Dock = DockStyle.Fill;
				lblMySQL.Height = 158;
				lblMySQL.Text = "If you are really interested in \"MySQL to XML\" conversion please click and follow the link.";

				//***********************
				Button1.Enabled = false;
				Label6.Visible = false;
				Label7.Visible = false;
				RichTextBox1.Visible = false;
				txbxExtProps.Visible = false;
				ListBox1.Visible = false;
				Label4.Text = "Database:";

				Panel2.Top = GroupBox1.Top + GroupBox1.Height + 5;
				Panel2.Height = txbxInitCtlg.Top + txbxInitCtlg.Height + 5;
				Height = Panel2.Top + Panel2.Height + Panel1.Height + SystemInformation.BorderSize.Height + SystemInformation.FrameBorderSize.Height + SystemInformation.Border3DSize.Height + SystemInformation.CaptionHeight;
			}
			else
			{
				lblMySQL.Visible = false;
			}
		}

		/// <summary>
		/// Opens a web page through the shell and closes the dialog with ReturnCode still false. If
		/// starting it throws, a message is shown and the dialog stays open.
		/// </summary>
		private void lblMySQL_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				Process.Start("http://www.converter-vendor.example/XMLMySQLADO.htm");
				Close();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				System.Windows.Forms.MessageBox.Show("Internet connection problem!", "XML Converter", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Launches the system ODBC administrator, quoting the path in case it contains spaces.
		/// BrowseODBC makes ListBox1_Enter rescan once, so DSNs added there appear when the user
		/// returns to the list; any failure to start is ignored.
		/// </summary>
		private void Button1_Click(object sender, System.EventArgs e)
		{
			try
			{
				string strPath = "\"" + Environment.GetFolderPath(Environment.SpecialFolder.System) + "\\odbcad32.exe\"";
				Process.Start(strPath);
				BrowseODBC = true;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// The layout part runs on uncheck as well as on check, and only dbType is guarded by
		/// rbODBC.Checked. With the designer values, Panel2.Top is 1 + 104 + 5 + 69 = 179 and
		/// Panel2.Height is 94 + 96 + 5 = 195. Label5 then reads OR between table name and query,
		/// and ScanDSN refills the DSN list.
		/// </summary>
		private void rbODBC_CheckedChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			Button1.Enabled = true;
			Label6.Visible = true;
			Label7.Visible = true;
			RichTextBox1.Visible = true;
			txbxExtProps.Visible = false;
			ListBox1.Visible = true;
			Label4.Text = "Table Name:";
			Label6.Text = "Insert query:";

			Panel2.Top = GroupBox1.Top + GroupBox1.Height + 5 + ListBox1.Height;
			Panel2.Height = txbxInitCtlg.Top + RichTextBox1.Height + 5;
			Height = Panel2.Top + Panel2.Height + Panel1.Height + SystemInformation.BorderSize.Height + SystemInformation.FrameBorderSize.Height + SystemInformation.Border3DSize.Height + SystemInformation.CaptionHeight;

			lblMySQL.Visible = false;
			//***********************
			GlobModl.dbType = Convert.ToInt32(Interaction.IIf(rbODBC.Checked, 3, GlobModl.dbType));
			txbxInitCtlg.Visible = false;
			Label5.Text = "OR";
			ScanDSN();
		}

		/// <summary>
		/// Keeps Panel2 flush left and as wide as the form less one border on each side.
		/// </summary>
		private void frmOpenDB_Resize(System.Object sender, System.EventArgs e)
		{
			Panel2.Left = 0;
			Panel2.Width = Width - SystemInformation.BorderSize.Width * 2;
		}

		/// <summary>
		/// Lists section names from ODBC.INI in the parent of the system directory. For
		/// C:\Windows\System32 the last backslash is at position 11, so the file read is
		/// C:\Windows\ODBC.INI; if the file is missing, the list stays empty.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private void ScanDSN()
		{
			try
			{
				int i = 0;
				string ODBCfile = null;
				ODBCfile = System.Environment.SystemDirectory;
				i = Strings.InStrRev(ODBCfile, "\\", -1, CompareMethod.Binary);
				ODBCfile = Strings.Mid(ODBCfile, 1, i) + "ODBC.INI";
				ListBox1.Items.Clear();
				//Begin
				int j = 0;
				int p = 0;
				if (FileSystem.Dir(ODBCfile, FileAttribute.Normal) != "")
				{
					int FN = FileSystem.FreeFile();
					FileSystem.FileOpen(FN, ODBCfile, OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1);
					var Buffer = new string(' ', checked((int)FileSystem.FileLen(ODBCfile)));
					FileSystem.FileGet(FN, ref Buffer, -1L, false);
					FileSystem.FileClose(FN);
					//Separate
					p = 0;
					// The whole file is read into Buffer. Each pass takes the text between the
					// first [ and the first ], then cuts Buffer after that ]. The first section is
					// skipped because p is still 0, so [A] ... [B] ... [C] adds B and C; parsing
					// stops once no [ or ] is left.
					while (true)
					{
						i = Strings.InStr(Buffer, "[", CompareMethod.Binary);
						if (i > 0)
						{
							j = Strings.InStr(Buffer, "]", CompareMethod.Binary);
							if (j > 0)
							{
								if (p > 0)
								{
									ListBox1.Items.Add(Strings.Mid(Buffer, i + 1, j - i - 1));
								}
								Buffer = Strings.Trim(Strings.Mid(Buffer, j + 1));
								p = 1;
							}
							else
							{
								break;
							}
						}
						else
						{
							break;
						}
					}
					//*********************************************************
					//Pozition last setting
					if (GlobModl.db_ODBCidx > -1)
					{
						// Reselecting the last saved index raises SelectedIndexChanged, which
						// updates GlobModl.ODBCDSName; an index beyond the new list throws and is
						// cleared by the catch below.
						ListBox1.SelectedIndex = GlobModl.db_ODBCidx;
					}
				}
			}
			catch (Exception ex)
			{
				// An error during the scan is cleared, leaving whatever entries were already
				// added.
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Rescans only after Button1 opened the administrator, and clears the flag so later focus
		/// changes do not rescan.
		/// </summary>
		private void ListBox1_Enter(System.Object eventSender, System.EventArgs eventArgs)
		{
			if (BrowseODBC)
			{
				ScanDSN();
				ListBox1.Refresh();
				BrowseODBC = false;
			}
		}

		/// <summary>
		/// In type 3, table name and query exclude each other: text in one disables the other, and
		/// emptying it enables the other again.
		/// </summary>
		private void txbxConnStr_TextChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			if (GlobModl.dbType == 3)
			{
				RichTextBox1.Enabled = txbxConnStr.Text == "";
			}
		}

		private void RichTextBox1_TextChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			if (GlobModl.dbType == 3)
			{
				txbxConnStr.Enabled = RichTextBox1.Text == "";
			}
		}

		/// <summary>
		/// Convert.ToString turns a null selection into an empty string, so a cleared list stores
		/// an empty name in GlobModl.ODBCDSName.
		/// </summary>
		private void ListBox1_SelectedIndexChanged(System.Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				GlobModl.ODBCDSName = Convert.ToString(ListBox1.SelectedItem);
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Writes GlobModl.TrustedConnection at once, before OK, and disables the user name,
		/// password and extended properties while it is checked. btnOk_Click reads this global
		/// rather than the check box when it builds the type 1 string.
		/// </summary>
		private void chbTrustedConnection_CheckedChanged(object sender, EventArgs e)
		{
			GlobModl.TrustedConnection = this.chbTrustedConnection.Checked;
			if (GlobModl.TrustedConnection)
			{
				this.txbxUserName.Enabled = false;
				this.txbxPassword.Enabled = false;
				this.txbxExtProps.Enabled = false;
			}
			else
			{
				this.txbxUserName.Enabled = true;
				this.txbxPassword.Enabled = true;
				this.txbxExtProps.Enabled = true;
			}
		}

	}

}
