/*
 * Loads a chosen data source into the form. It takes the file from an open dialog or from the
 * passed name and builds an OLE DB connection string from the file extension. Word, text and other
 * files are first converted into a temporary Access database, and the method connects to that
 * instead. It then reads the table schema and fills tvwData with a root, a DBProperties branch and
 * one node per table holding a PROPERTIES branch and one node per column. Table_Load must fill
 * dset for each table before its counts are read, and the progress bar and source label are reset
 * on each exit taken after the wait message appears.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
namespace XMLConverter
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Set by SheetsList for Excel sources and used to bound the match against
        /// GlobModl.arrSheetsList; after the table loop it is overwritten with the total schema row
        /// count.
        /// </summary>
        int intSheets;
        /// <summary>
        /// Display name for the tree root: the text after the last "/" or "\" of the chosen path,
        /// replaced by GlobModl.ODBCDSName when a name was passed in.
        /// </summary>
        string strFname;
        /// <summary>
        /// Filled by Table_Load; read here only for the column and row counts of the table named
        /// GlobModl.tableName.
        /// </summary>
        DataSet dset;
        /// <summary>
        /// Kept across calls; each load closes the previous connection before replacing it.
        /// </summary>
        private OleDbConnection objConn;

        #region "Windows Form Designer generated code "


		#endregion

		#region "Event handlers"

		/// <summary>
		/// An empty strFName means an interactive pick through dlgOpen, which sets
		/// GlobModl.ODBCmemory on OK. A non-empty value is copied into dlgOpen.FileName, and the
		/// root, DBName and DataBase Type labels then use ODBC wording and GlobModl.ODBCDSName.
		/// </summary>
		private void Load_Data(string strFName = "")
		{
			bool isSelected = true;
			bool DelTabPage;
			// TabPage2 is taken out of TabControl1 on every load if present; nothing in this
			// method adds it back.
			DelTabPage = TabControl1.Controls.Contains(TabPage2);
			if (DelTabPage)
			{
				TabControl1.Controls.Remove(TabPage2);
			}

			try
			{
				if (strFName == "")
				{
					dlgOpen.Title = "Select Data Source";
					// The dialog opens on the filter index stored last time; a changed index is
					// saved below with SaveSetting so the next run starts there.
					dlgOpen.FilterIndex = GlobModl.OpenFiltIn;
					dlgOpen.Filter = "Excel files(*.xls)|*.xls|Excel files(*.xlsx)|*.xlsx|Access Databases(*.mdb)|*.mdb|Access Databases(*.accdb)|*.accdb|Word documents(*.docx)|*.docx|CSV files (*.csv)|*.csv|Text files (*.txt)|*.txt|JSON files (*.json)|*.json|All files (*.*)|*.*";
					isSelected = dlgOpen.ShowDialog() == DialogResult.OK;
					if (isSelected)
					{
						GlobModl.ODBCmemory = true;
					}
				}
				else
				{
					dlgOpen.FileName = strFName;
				}

				if (isSelected)
				{
					GlobModl.strPath = dlgOpen.FileName;
					// An empty path ends the load before any progress display is shown, so nothing
					// needs resetting.
					if (GlobModl.strPath == "")
					{
						return;
					}

					if (dlgOpen.FilterIndex != GlobModl.OpenFiltIn)
					{
						GlobModl.OpenFiltIn = dlgOpen.FilterIndex;
						Interaction.SaveSetting("XMLConverter", "Positions", "OpenFiltIn", GlobModl.OpenFiltIn.ToString());
					}

					int i;
					// Example: "C:\data\book.xlsx" has no "/", so the search falls back to "\" and
					// finds position 8, and Mid from 9 gives "book.xlsx"; with no separator the
					// whole name is kept.
					i = Strings.InStrRev(dlgOpen.FileName, "/");
					i = (i == 0) ? Strings.InStrRev(dlgOpen.FileName, @"\") : i;

					strFname = (i == 0) ? dlgOpen.FileName : Strings.Mid(dlgOpen.FileName, i + 1);

					prgrBar.Visible = true;
					lblPrg.Visible = true;
					lblSource.Text = "SOURCE FILE OPENNING. PLEASE WAIT...";
					lblSource.ForeColor = SystemColors.ActiveCaptionText;
					lblSource.BackColor = SystemColors.ActiveCaption;
					Refresh();

					ShowProgress(5, "Data Source file openning. Please wait...");

					string docType;
					// Text after the last dot, upper-cased: "a.b.xlsx" gives "XLSX". With no dot
					// InStrRev returns 0, Mid from 1 returns the whole path, and the file falls to
					// the final else branch.
					docType = Strings.UCase(Strings.Mid(GlobModl.strPath, Strings.InStrRev(GlobModl.strPath, ".") + 1));
					// fType codes set here are 1 Access, 2 Excel, 3 Word, 4 text or other, and 8
					// JSON; the DataBase Type label later reads the same codes.
					if (docType == "MDB")
					{
						GlobModl.fType = 1;
						GlobModl.strConn = "Provider=Microsoft.JET.OLEDB.4.0;Data Source = " + GlobModl.strPath;
					}
					else if (docType == "ACCDB")
					{
						GlobModl.fType = 1;
						GlobModl.strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source = " + GlobModl.strPath;
					}
					else if (docType == "XLSX")
					{
						GlobModl.fType = 2;

						// With XlsConvertMode on, a modal frmXlsConvertMode runs before the
						// connection string is built; progress drops to 0 while it is open and
						// returns to 5 afterwards.
						if (GlobModl.XlsConvertMode)
						{
							ShowProgress(0, "Open " + strFname);
							frmXlsConvertMode frm;
							frm = new frmXlsConvertMode();
							frm.ShowDialog();
							frm.Dispose();
							Refresh();
							ShowProgress(5, "Open " + strFname);
						}

						GlobModl.FastXls = true;
						// allowHdr decides whether the first row supplies column names; when it is
						// off, "hdr=no" is added. IMEX=1 is present either way.
						GlobModl.strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + GlobModl.strPath + ";Extended Properties=" + ((GlobModl.allowHdr) ? "\"Excel 12.0 Xml;IMEX=1;\"" : "\"Excel 12.0 Xml;IMEX=1;hdr=no\"");
					}
					else if (docType == "XLS")
					{
						GlobModl.fType = 2;
						if (GlobModl.XlsConvertMode)
						{
							ShowProgress(0, "Open " + strFname);
							frmXlsConvertMode frm;
							frm = new frmXlsConvertMode();
							frm.ShowDialog();
							frm.Dispose();
							Refresh();
							ShowProgress(5, "Open " + strFname);
						}

						GlobModl.FastXls = true;
						GlobModl.strConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + GlobModl.strPath + ";Extended Properties=" + ((GlobModl.allowHdr) ? "\"Excel 8.0;IMEX=1;\"" : "\"Excel 8.0;hdr=no;IMEX=1\"");
					}
					else if (docType == "DOC")
					{
						GlobModl.fType = 3;
						// On failure the progress display is reset and the method returns; the
						// message adds the options hint only when GlobModl.OfficeWord is off.
						if (!Doc2Mdb())
						{
							prgrBar.Visible = false;
							lblPrg.Visible = false;
							lblSource.Text = "Source";
							lblSource.ForeColor = SystemColors.ActiveCaption;
							lblSource.BackColor = SystemColors.Control;
							Refresh();
							MessageBox.Show("Word document is not accessible!" + ((GlobModl.OfficeWord) ? "" : "\nGo: Tools->Options->Common and check 'Use MS Office Automation for Word documents conversion'. MS Office 2007 must be installed at the PC."), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							return;
						}

						// strPath now points at the converted database, while dlgOpen.FileName
						// still holds the original file, and the labels show that original name.
						GlobModl.strPath = GlobModl.TempDir + "TEMP_XLS.accdb";
						GlobModl.strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source = " + GlobModl.strPath;
					}
					else if (docType == "DOCX")
					{
						GlobModl.fType = 3;
						if (!DocX2XML())
						{
							prgrBar.Visible = false;
							lblPrg.Visible = false;
							lblSource.Text = "Source";
							lblSource.ForeColor = SystemColors.ActiveCaption;
							lblSource.BackColor = SystemColors.Control;
							Refresh();
							MessageBox.Show("Word document is not accessible!" + ((GlobModl.OfficeWord) ? "" : "\nGo: Tools->Options->Common and check 'Use MS Office Automation for Word documents conversion'. MS Office 2007 must be installed at the PC."), "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							return;
						}

						GlobModl.strPath = GlobModl.TempDir + "TEMP_XLS.accdb";
						GlobModl.strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source = " + GlobModl.strPath;
					}
					else if (docType == "JSON")
					{
						// JSON2XML returns an empty string on success or an error text. The error
						// is shown but the property tree is still built, and the method returns
						// without opening any OLE DB connection.
						GlobModl.fType = 8;
						string res;
						res = JSON2XML(false);
						if (res != String.Empty)
						{
							MessageBox.Show(GlobModl.strPath + " JSON file is not accessible!\n" + res, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						}
						prgrBar.Visible = false;
						lblPrg.Visible = false;
						lblSource.Text = "Source";
						lblSource.ForeColor = SystemColors.ActiveCaption;
						lblSource.BackColor = SystemColors.Control;
						Refresh();

						{
							TreeView trv;
							trv = tvwData;
							trv.ImageList = null;
							trv.BeginUpdate();
							trv.Nodes.Clear();
							TreeNode nodTrv;
							nodTrv = new TreeNode(strFname);
							trv.Nodes.Add(nodTrv);
							nodTrv = new TreeNode("File Properties");
							tvwData.Nodes[0].Nodes.Add(nodTrv);
							nodTrv = new TreeNode("File Type=JSON");
							tvwData.Nodes[0].Nodes[0].Nodes.Add(nodTrv);
							nodTrv = new TreeNode("File Path=" + dlgOpen.FileName);
							tvwData.Nodes[0].Nodes[0].Nodes.Add(nodTrv);
							string lstr;
							// The size is truncated, not rounded: 1234567 bytes gives "1 Mb", 4500
							// gives "4 Kb", and exactly 1000 stays "1000 bytes".
							lstr = FileSystem.FileLen(GlobModl.strPath).ToString();
							if (System.Convert.ToInt32(lstr) > 1000000)
							{
								lstr = Strings.Mid(lstr, 1, Strings.Len(lstr) - 6) + " Mb";
							}
							else if (System.Convert.ToInt32(lstr) > 1000)
							{
								lstr = Strings.Mid(lstr, 1, Strings.Len(lstr) - 3) + " Kb";
							}
							else
							{
								lstr = lstr + " bytes";
							}
							nodTrv = new TreeNode("File Size=" + lstr);
							tvwData.Nodes[0].Nodes[0].Nodes.Add(nodTrv);
							trv.EndUpdate();
							trv.ContextMenuStrip = null;
							trv.Nodes[0].Expand();
							trv = null;
						}
						return;
					}
					else
					{
						GlobModl.fType = 4;
						// Txt2Mdb is told whether a name was passed in rather than picked in the
						// dialog.
						if (!Txt2Mdb(strFName != ""))
						{
							prgrBar.Visible = false;
							lblPrg.Visible = false;
							lblSource.Text = "Source";
							lblSource.ForeColor = SystemColors.ActiveCaption;
							lblSource.BackColor = SystemColors.Control;
							Refresh();
							MessageBox.Show(GlobModl.strPath + " file is not accessible!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							return;
						}

						GlobModl.strPath = GlobModl.TempDir + "TEMP_XLS.accdb";
						GlobModl.strConn = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source = " + GlobModl.strPath;
					}

					Refresh();

					ShowProgress(60, "Define names of Excel spreadsheets");
					// Sheet names are listed only for Excel loaded with FastXls; intSheets then
					// bounds the loop over GlobModl.arrSheetsList below.
					if (GlobModl.fType == 2 & GlobModl.FastXls)
					{
						intSheets = SheetsList();
					}
					Refresh();

					ShowProgress(70, "Define names of Excel spreadsheets");
					string strDBName;

					try
					{
						// Errors are swallowed, which covers the first load while objConn is still
						// null.
						objConn.Close();
					}
					catch (Exception)
					{
					}

					objConn = new OleDbConnection(GlobModl.strConn);
					DataGrid1.Visible = false;
					XMLVw.Visible = false;
					lblTarget.Text = "Target";



					objConn.Open();
					DataTable schemaTable;
					// The fourth restriction, table type, is set to "TABLE", so views and system
					// tables are not returned.
					schemaTable = objConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object[] { null, null, null, "TABLE" });

					{
						TreeView trv;
						trv = tvwData;
						trv.ImageList = null;
						trv.BeginUpdate();
						trv.Nodes.Clear();
						// allTablesChecked is cleared because the tree is rebuilt from scratch.
						allTablesChecked = false;
						if (strFName != "")
						{
							strFname = GlobModl.ODBCDSName;
						}

						TreeNode nodTrv;
						nodTrv = new TreeNode(strFname);
						nodTrv.Tag = "Root";
						trv.Nodes.Add(nodTrv);
						Refresh();

						ShowProgress(80, "Add to Tree database properties");
						nodTrv = new TreeNode("DBProperties");
						nodTrv.Tag = "DBProperties";
						trv.Nodes[0].Nodes.Add(nodTrv);
						// A passed-in name always shows "ODBC"; otherwise the label follows fType,
						// and any code not listed shows "Oracle".
						nodTrv = new TreeNode("DataBase Type=" + ((strFName == "") ? ((GlobModl.fType == 1) ? "MS Access" : ((GlobModl.fType == 2) ? "MS Excel" : ((GlobModl.fType == 3) ? "MS Word" : ((GlobModl.fType == 4) ? "Text file" : ((GlobModl.fType == 8) ? "JSON" : "Oracle"))))) : "ODBC"));
						nodTrv.Tag = "DBType";
						trv.Nodes[0].Nodes[0].Nodes.Add(nodTrv);
						nodTrv = new TreeNode("DataBase Name=" + ((strFName == "") ? dlgOpen.FileName : GlobModl.ODBCDSName));
						nodTrv.Tag = "DBName";
						trv.Nodes[0].Nodes[0].Nodes.Add(nodTrv);
						// j indexes the current table node under the root. It starts at 1 because
						// index 0 is DBProperties and grows only for tables actually added, so
						// skipped sheets leave no gap.
						int j;
						j = 1;
						Refresh();

						ShowProgress(90, "Parse table schema and add to Tree");
						foreach (DataRow trow in schemaTable.Rows)
						{
							string strTpname;
							strTpname = System.Convert.ToString(trow["TABLE_NAME"]);
							string m_NewTpname;
							m_NewTpname = strTpname;
							int FastXlsSheetIgnore;
							FastXlsSheetIgnore = 0;

							// With a sheet list, the name loses surrounding quotes and a trailing
							// "$" ("'My Sheet$'" becomes "My Sheet"). The sheet is kept only if
							// its trimmed form equals some entry of arrSheetsList.
							if (GlobModl.fType == 2 & GlobModl.FastXls)
							{
								if (intSheets > 0)
								{
									FastXlsSheetIgnore = 1;
									{
										int loopTo = intSheets - 1;
										for (i = 0; i <= loopTo; i++)
										{
											if (FastXlsSheetIgnore == 1)
											{
												if (Strings.InStr(m_NewTpname, "'") == 1 & Strings.InStrRev(m_NewTpname, "'") == Strings.Len(m_NewTpname))
												{
													m_NewTpname = Strings.Mid(m_NewTpname, 2, Strings.Len(m_NewTpname) - 2);
												}

												if (Strings.InStrRev(m_NewTpname, "$") == Strings.Len(m_NewTpname))
												{
													m_NewTpname = Strings.Mid(m_NewTpname, 1, Strings.Len(m_NewTpname) - 1);
												}

												if (Strings.Trim(m_NewTpname) == GlobModl.arrSheetsList[i])
												{
													FastXlsSheetIgnore = 0;
												}
											}
										}
									}
								}
								else
								{
									// Without a sheet list, a name is kept when it has no "$" or
									// when its last "$" ends the name or is followed only by a
									// quote. "Sheet1$" is kept, but "Sheet1$A1:B2" is skipped.
									FastXlsSheetIgnore = Strings.InStrRev(m_NewTpname, "$");
									if (FastXlsSheetIgnore > 0)
									{
										if (Strings.Mid(m_NewTpname, FastXlsSheetIgnore) == "$" | Strings.Mid(m_NewTpname, FastXlsSheetIgnore) == "$'")
										{
											FastXlsSheetIgnore = 0;
										}
									}
								}
							}

							if (FastXlsSheetIgnore == 0)
							{
								nodTrv = new TreeNode(strTpname);
								nodTrv.Tag = "Table";
								trv.Nodes[0].Nodes.Add(nodTrv);
								nodTrv = new TreeNode("PROPERTIES");
								trv.Nodes[0].Nodes[j].Nodes.Add(nodTrv);
								// tableName must be set before Table_Load, because the counts
								// below index dset by this name.
								GlobModl.tableName = strTpname;

								Table_Load();

								if (strFName != "")
								{
									// For a passed-in name, the query text is listed under
									// PROPERTIES only when GlobModl.db_ConnStr is empty.
									if (GlobModl.db_ConnStr == "")
									{
										nodTrv = new TreeNode("Query script = " + GlobModl.db_SQLstr);
										trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);
									}
								}

								nodTrv = new TreeNode("Columns = " + dset.Tables[GlobModl.tableName].Columns.Count.ToString());
								trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);
								nodTrv = new TreeNode("Rows = " + dset.Tables[GlobModl.tableName].Rows.Count.ToString());
								trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);
								nodTrv = new TreeNode("Schema=" + trow["TABLE_SCHEMA"]);
								trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);
								nodTrv = new TreeNode("Catalog=" + trow["TABLE_CATALOG"]);
								trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);
								nodTrv = new TreeNode("GUID=" + trow["TABLE_GUID"]);
								trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);
								nodTrv = new TreeNode("Description=" + trow["DESCRIPTION"]);
								trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);
								nodTrv = new TreeNode("PropID=" + trow["TABLE_PROPID"]);
								trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);
								nodTrv = new TreeNode("Created=" + trow["DATE_CREATED"]);
								trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);
								nodTrv = new TreeNode("Modified=" + trow["DATE_MODIFIED"]);
								trv.Nodes[0].Nodes[j].Nodes[0].Nodes.Add(nodTrv);

								OleDbCommand myCommand;
								// The table name is bracketed for every type except fType 5, which
								// is never set in this method.
								myCommand = new OleDbCommand("SELECT * FROM " + ((GlobModl.fType == 5) ? "" : "[") + strTpname + ((GlobModl.fType == 5) ? "" : "]"), objConn);
								OleDbDataReader myReader;
								myReader = myCommand.ExecuteReader();
								DataTable myDataTable;
								// The schema table has one row per result column. Each row becomes
								// a node at index k, starting at 1 after PROPERTIES, with one
								// child per schema attribute.
								myDataTable = myReader.GetSchemaTable();
								int k;
								k = 1;
								foreach (DataRow cRow in myDataTable.Rows)
								{
									nodTrv = new TreeNode(System.Convert.ToString(cRow["ColumnName"]));
									trv.Nodes[0].Nodes[j].Nodes.Add(nodTrv);

									foreach (DataColumn myDataColumn in myDataTable.Columns)
									{
										if (myDataColumn.ColumnName != "ColumnName")
										{
											// DataType is read from character 8, so "System.Int32"
											// shows as "Int32"; other attributes are shown whole.
											nodTrv = new TreeNode(myDataColumn.ColumnName + " = " + Strings.Mid(cRow[myDataColumn].ToString(), (myDataColumn.ColumnName == "DataType") ? 8 : 1));
											trv.Nodes[0].Nodes[j].Nodes[k].Nodes.Add(nodTrv);
										}
									}
									k = k + 1;
								}

								// The reader is closed before the next table's command because
								// every command reuses the same connection.
								myReader.Close();

								j = j + 1;
							}
						}
						// The count includes the skipped sheets.
						intSheets = schemaTable.Rows.Count;

						lblSource.ForeColor = SystemColors.ActiveCaption;
						lblSource.BackColor = SystemColors.Control;
						Refresh();

						ShowProgress(100, "Done");
						objConn.Close();
						trv.EndUpdate();
						trv.ContextMenuStrip = null;
						trv.Nodes[0].Expand();

						strDBName = (strFName == "") ? dlgOpen.FileName : "ODBC DSN - " + GlobModl.ODBCDSName;

						lblSource.Text = "Source: " + strDBName;
						// Width is measured on dlgOpen.FileName even for ODBC text. If it exceeds
						// the label width minus 60 pixels, the label shows the first 16
						// characters, "..." and the last 36.
						var sz = TextRenderer.MeasureText(dlgOpen.FileName, lblSource.Font);
						if (sz.Width > lblSource.Width - 60)
						{
							lblSource.Text = "Source: " + Strings.Mid(dlgOpen.FileName, 1, 16) + "..." + Strings.Right(dlgOpen.FileName, 36);
						}

						prgrBar.Visible = false;
						lblPrg.Visible = false;

						// Unbinding leaves the grid with no rows from the previous source.
						DataGridView1.DataSource = null;
						DataGridView1.Refresh();
					}
				}
			}
			catch (Exception ex)
			{
				// The catch restores the progress and label state set at the start, so a failed
				// load does not leave the wait message showing, lets the tree draw again and
				// closes the source.
				tvwData.EndUpdate();
				objConn?.Close();
				prgrBar.Visible = false;
				lblPrg.Visible = false;
				lblSource.Text = "Source";
				lblSource.ForeColor = SystemColors.ActiveCaption;
				lblSource.BackColor = SystemColors.Control;
				Refresh();
				MessageBox.Show(ex.Message, "Error");
				return;
			}
		}
		#endregion
	}
}
