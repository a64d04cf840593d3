/*
 * Connects to a database chosen in a dialog, or reconnects with the current settings, and fills
 * the tvwData tree with its objects. The GlobModl.dbType setting picks the path: 0 builds an OLE
 * DB connection and reads Oracle tables, synonyms, views, stored source and triggers; 1 reads SQL
 * Server tables and views from sysobjects; 2 reads saved views from a local Access file; 3 hands
 * off to OpenCsvFile. View, procedure and trigger text go into the GlobModl.arrViewText,
 * arrProcText and arrTrggText arrays, indexed by the numbers in node tags such as "View0" or
 * "Pack1". Later steps find tree branches by fixed child indexes, so the order in which branch
 * nodes are added must be kept.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.IO;
using System.Diagnostics;
using System.Drawing;
using System.Data;
using System.Data.OleDb;
using System.Xml.XPath;
namespace XMLConverter
{
	public partial class frmMain : Form
	{
		
		/// <summary>
		/// With reopen true the dialog is skipped and the GlobModl settings and dbName from the
		/// previous open are reused.
		/// </summary>
		private void OpenDatabase(bool reopen = false)
		{
			OleDbDataAdapter adapter = null;
			OleDbCommand command;
			DataSet dataSet;
			DataTable table = new DataTable();
			TreeNode node;
			string sql = null;
			string lastSourceKey = null;
			string name;
			int tableIndex;
			int index;
			// TabPage2 is added back to the tab control if it is missing.
			if (!TabControl1.Controls.Contains(TabPage2))
			{
				TabControl1.Controls.Add(TabPage2);
			}
			try
			{
				// The caller returns without changes when the dialog's ReturnCode is false.
				if (!reopen)
				{
					frmOpenDB openForm = new frmOpenDB();
					openForm.ShowDialog();
					openForm.Dispose();
					this.Refresh();
					if (!openForm.ReturnCode)
					{
						return;
					}
					// A fresh open names the root node "<connection string>.<user name>".
					dbName = string.Concat(GlobModl.db_ConnStr, ".", GlobModl.db_UserName);
				}
				// The progress bar and the highlighted status label stay visible until the load
				// ends; both the success path and the catch block reset them.
				prgrBar.Visible = true;
				lblPrg.Visible = true;
				lblSource.Text = "DATABASE " + (reopen ? "RE" : "") + "OPENNING. PLEASE WAIT...";
				lblSource.ForeColor = SystemColors.ActiveCaptionText;
				lblSource.BackColor = SystemColors.ActiveCaption;
				this.Refresh();
				ShowProgress(10, "Open Database");
				// Each dbType sets GlobModl.fType (0 gives 5, 1 gives 6, 2 gives 7) and builds the
				// OLE DB connection string from the GlobModl settings; fType is read again for the
				// final status label.
				if (GlobModl.dbType == 0)
				{
					GlobModl.fType = 5;
					GlobModl.strConn = string.Concat(new string[] {"Provider=MSDAORA; Data Source=", GlobModl.db_ConnStr, "; User ID=", GlobModl.db_UserName, "; Password=", GlobModl.db_Password, ";"});
				}
				else if (GlobModl.dbType == 1)
				{
					GlobModl.fType = 6;
					if (GlobModl.TrustedConnection)
					{
						GlobModl.strConn = string.Concat(new string[] {"Provider=SQLOLEDB.1;Initial Catalog=", GlobModl.db_InitCtlg, ";Data Source=", GlobModl.db_ConnStr, ";Integrated Security=SSPI"});
					}
					else
					{
						GlobModl.strConn = string.Concat(new string[] {"Provider=SQLOLEDB.1;Password=", GlobModl.db_Password, ";Persist Security Info=True;User ID=", GlobModl.db_UserName, ";Initial Catalog=", GlobModl.db_InitCtlg, ";Data Source=", GlobModl.db_ConnStr, ";Extended Properties='", GlobModl.db_ExtProps, "';"});
					}
					// Appends the catalog, or "Master" when none is set, on a fresh open (a reopen
					// keeps dbName). The separating dot is left out when dbName begins with a dot.
					if (!reopen)
						dbName = dbName + (Operators.CompareString(Strings.Mid(dbName, 1, 1), ".", false) == 0 ? "" : ".") + (string.IsNullOrEmpty(GlobModl.db_InitCtlg) ? "Master" : GlobModl.db_InitCtlg);
				}
				else if (GlobModl.dbType == 2)
				{
					GlobModl.fType = 7;
					GlobModl.strConn = string.Concat(new string[] {"Provider=MySqlProv;Data Source=", GlobModl.db_ConnStr, ";Integrated Security=;Password=", GlobModl.db_Password, ";User ID=", GlobModl.db_UserName, ";Location=", GlobModl.db_InitCtlg, ";Extended Properties="});
				}
				else if (GlobModl.dbType == 3)
				{
					FileVersionInfo versionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath);
					// Strips the executable's original file name, as written and in upper case,
					// from its path to leave the folder. Example: "C:\Apps\Conv.exe" with original
					// name "Conv.exe" gives "C:\Apps\".
					string appDir = Strings.Replace(Strings.Replace(Application.ExecutablePath, versionInfo.OriginalFilename, "", 1, -1, CompareMethod.Binary), Strings.UCase(versionInfo.OriginalFilename), "", 1, -1, CompareMethod.Binary);
					OpenCsvFile(appDir + "TEMP.csv");
					return;
				}
				tvwData.ContextMenuStrip = mnutvwData;
				// The tree's menu holds the hidden OracleViews menu's items (Create/Delete Table, View…).
				ToolStripItem[] treeItems = new ToolStripItem[ToolStripMenuItemOracleView.DropDownItems.Count];
				ToolStripMenuItemOracleView.DropDownItems.CopyTo(treeItems, 0);
				ToolStripMenuItemOracleView.DropDownItems.Clear();
				mnutvwData.Items.AddRange(treeItems);
				this.Refresh();
				ShowProgress(20, "Open Database connection");
				dataSet = new DataSet();
				// With dbType 2 no server connection is opened, the adapter stays null and table
				// remains the empty DataTable from the declarations, so no table nodes are added.
				if (GlobModl.dbType != 2)
				{
					dbConnection = new OleDbConnection(GlobModl.strConn);
					DataGrid1.Visible = false;
					XMLVw.Visible = false;
					lblTarget.Text = "Target";
					dbConnection.Open();
					this.Refresh();
					ShowProgress(30, "Open Database connection");
					adapter = new OleDbDataAdapter();
					// Mapping the default "Table" source name makes Fill store the result as
					// "all_tables", the name read back below.
					adapter.TableMappings.Add("Table", "all_tables");
					if (GlobModl.dbType == 0)
					{
						// OLE DB binds "?" placeholders by position, so the single parameter added
						// below supplies the owner; a null user name is sent as an empty string.
						sql = "select table_name from all_tables where owner=?";
					}
					else if (GlobModl.dbType == 1)
					{
						// Type 'U' selects user tables; the id column is kept for the table node's
						// tag.
						sql = "select name,id from sysobjects where type='U'";
					}
					command = new OleDbCommand(sql, dbConnection);
					command.CommandType = CommandType.Text;
					if (GlobModl.dbType == 0)
					{
						command.Parameters.AddWithValue("owner", GlobModl.db_UserName ?? "");
					}
					adapter.SelectCommand = command;
					adapter.Fill(dataSet);
					adapter.Dispose();
					dataSet.AcceptChanges();
					table = dataSet.Tables["all_tables"];
				}
				tvwData.ImageList = imgTreeList;
				tvwData.BeginUpdate();
				// The tree is rebuilt from scratch, so indexes such as Nodes[0].Nodes[1] below
				// always refer to the nodes added here.
				tvwData.Nodes.Clear();
				node = new TreeNode(dbName);
				node.Tag = "Root";
				node.ImageIndex = 0;
				tvwData.Nodes.Add(node);
				this.Refresh();
				ShowProgress(40, "Add to Tree main database nodes");
				// Branch order under the root sets the indexes used later: 0 Properties, 1 Tables,
				// then for dbType 0 2 Synonyms, 3 Views, 4 Stored Procedures, 5 Functions, 6
				// Packages, 7 Triggers; for other types Views is at 2.
				node = new TreeNode("Properties");
				node.ImageIndex = 1;
				node.SelectedImageIndex = 1;
				node.Tag = "DBProperties";
				tvwData.Nodes[0].Nodes.Add(node);
				node = new TreeNode("Tables");
				node.ImageIndex = 2;
				node.SelectedImageIndex = 2;
				node.Tag = "DBTables";
				tvwData.Nodes[0].Nodes.Add(node);
				if (GlobModl.dbType == 0)
				{
					node = new TreeNode("Synonyms");
					node.ImageIndex = 4;
					node.SelectedImageIndex = 4;
					node.Tag = "DBSynonyms";
					tvwData.Nodes[0].Nodes.Add(node);
				}
				// With dbType 2 the branch is labelled "SQLViews"; its tag is still "DBViews".
				node = new TreeNode((GlobModl.dbType == 2 ? "SQL" : "") + "Views");
				node.ImageIndex = 4;
				node.SelectedImageIndex = 4;
				node.Tag = "DBViews";
				tvwData.Nodes[0].Nodes.Add(node);
				if (GlobModl.dbType == 0)
				{
					node = new TreeNode("Stored Procedures");
					node.ImageIndex = 6;
					node.SelectedImageIndex = 6;
					node.Tag = "DBStored Procedures";
					tvwData.Nodes[0].Nodes.Add(node);
					node = new TreeNode("Functions");
					node.ImageIndex = 6;
					node.SelectedImageIndex = 6;
					node.Tag = "DBFunctions";
					tvwData.Nodes[0].Nodes.Add(node);
					node = new TreeNode("Packages");
					node.ImageIndex = 6;
					node.SelectedImageIndex = 6;
					node.Tag = "DBPackages";
					tvwData.Nodes[0].Nodes.Add(node);
					node = new TreeNode("Triggers");
					node.ImageIndex = 6;
					node.SelectedImageIndex = 6;
					node.Tag = "DBTriggers";
					tvwData.Nodes[0].Nodes.Add(node);
				}
				// Any dbType other than 0 or 2 is labelled SQL Server.
				node = new TreeNode("DataBase Type=" + (GlobModl.dbType == 0 ? "Oracle" : (GlobModl.dbType == 2 ? "MySQL" : "SQL Server")));
				node.Tag = "DBType";
				node.ImageIndex = 1;
				node.SelectedImageIndex = 1;
				tvwData.Nodes[0].Nodes[0].Nodes.Add(node);
				node = new TreeNode("DataBase Name=" + dbName);
				node.Tag = "DBName";
				node.ImageIndex = 1;
				node.SelectedImageIndex = 1;
				tvwData.Nodes[0].Nodes[0].Nodes.Add(node);
				if (GlobModl.dbType != 2)
				{
					// ServerVersion needs the open connection from above, which dbType 2 never
					// has, hence the check.
					node = new TreeNode("Server Version=" + dbConnection.ServerVersion);
					node.Tag = "DBServer";
					node.ImageIndex = 1;
					node.SelectedImageIndex = 1;
					tvwData.Nodes[0].Nodes[0].Nodes.Add(node);
				}
				this.Refresh();
				ShowProgress(50, "Parse table schema and add Tables info to Tree");
				// tableIndex follows the position of the table node just added, so its child nodes
				// go under the right table.
				tableIndex = 0;
				foreach (DataRow row in table.Rows)
				{
					// DataRow column lookup falls back to a case-insensitive match, so "NAME" also
					// finds the "name" column from sysobjects.
					name = Conversions.ToString(row[GlobModl.dbType == 0 ? "TABLE_NAME" : "NAME"]);
					node = new TreeNode(name);
					if (GlobModl.dbType == 1)
					{
						// SQL Server table tags carry the object id, e.g. id 1234 gives
						// "Table1234"; other types get plain "Table".
						node.Tag = "Table" + Conversions.ToString(row["id"]);
					}
					else
					{
						node.Tag = "Table";
					}
					node.ImageIndex = 2;
					node.SelectedImageIndex = 2;
					tvwData.Nodes[0].Nodes[1].Nodes.Add(node);
					node = new TreeNode("Fields");
					// Child tags join a kind and the table name, e.g. "Fields_ORDERS" for table
					// ORDERS.
					node.Tag = "Fields_" + name;
					node.ImageIndex = 7;
					node.SelectedImageIndex = 7;
					tvwData.Nodes[0].Nodes[1].Nodes[tableIndex].Nodes.Add(node);
					// SQL Server tables get only Fields and Properties children; other types also
					// get Constraints and an index node, "Indexes" for Oracle and "Index"
					// otherwise.
					if (GlobModl.dbType != 1)
					{
						node = new TreeNode("Constraints");
						node.Tag = "Constraints_" + name;
						node.ImageIndex = 5;
						node.SelectedImageIndex = 5;
						tvwData.Nodes[0].Nodes[1].Nodes[tableIndex].Nodes.Add(node);
						node = new TreeNode("Index" + (GlobModl.dbType == 0 ? "es" : ""));
						node.Tag = "Indexes_" + name;
						node.ImageIndex = 3;
						node.SelectedImageIndex = 3;
						tvwData.Nodes[0].Nodes[1].Nodes[tableIndex].Nodes.Add(node);
					}
					node = new TreeNode("Properties");
					node.Tag = "Properties_" + name;
					node.ImageIndex = 1;
					node.SelectedImageIndex = 1;
					tvwData.Nodes[0].Nodes[1].Nodes[tableIndex].Nodes.Add(node);
					tableIndex = tableIndex + 1;
				}
				this.Refresh();
				ShowProgress(60, "Open Database synonyms");
				// objectCount starts with the number of tables; view counts are added to it later.
				objectCount = table.Rows.Count;
				if (GlobModl.dbType == 0)
				{
					adapter.TableMappings.Add("Table", "all_synonyms");
					// Lists public synonyms and the user's own, sorted by name.
					sql = "select * from all_synonyms where owner='PUBLIC' or owner=? order by synonym_name";
					command = new OleDbCommand(sql, dbConnection);
					command.CommandType = CommandType.Text;
					command.Parameters.AddWithValue("owner", GlobModl.db_UserName ?? "");
					adapter.SelectCommand = command;
					adapter.Fill(dataSet);
					adapter.Dispose();
					dataSet.AcceptChanges();
					table = dataSet.Tables["all_synonyms"];
					foreach (DataRow row in table.Rows)
					{
						name = Conversions.ToString(row["SYNONYM_NAME"]);
						// InStr returns 0 when "/" is absent, so synonyms whose names contain a
						// slash are left out of the tree.
						if (Strings.InStr(name, "/", CompareMethod.Binary) == 0)
						{
							node = new TreeNode(name);
							node.Tag = "Synonym";
							node.ImageIndex = 2;
							node.SelectedImageIndex = 2;
							tvwData.Nodes[0].Nodes[2].Nodes.Add(node);
						}
					}
					this.Refresh();
					ShowProgress(70, "Open Database views");
				}
				if (GlobModl.dbType != 2)
				{
					adapter.TableMappings.Add("Table", "all_views");
					if (GlobModl.dbType == 0)
					{
						sql = "select * from all_views where owner=? order by view_name";
					}
					else
					{
						sql = "select a.name,b.text from sysobjects a, syscomments b where a.type='V' and a.id=b.id";
					}
					command = new OleDbCommand(sql, dbConnection);
					command.CommandType = CommandType.Text;
					if (GlobModl.dbType == 0)
					{
						command.Parameters.AddWithValue("owner", GlobModl.db_UserName ?? "");
					}
					adapter.SelectCommand = command;
					adapter.Fill(dataSet);
					adapter.Dispose();
					dataSet.AcceptChanges();
					table = dataSet.Tables["all_views"];
					index = 0;
					// One slot per view plus one spare; slot i holds the text of the node tagged
					// "View" + i.
					GlobModl.arrViewText = new string[table.Rows.Count + 1];
					foreach (DataRow row in table.Rows)
					{
						name = Conversions.ToString(row[GlobModl.dbType == 0 ? "VIEW_NAME" : "name"]);
						node = new TreeNode(name);
						node.Tag = "View" + Conversions.ToString(index);
						node.ImageIndex = 8;
						node.SelectedImageIndex = 8;
						// Views go under branch 3 for Oracle and branch 2 for SQL Server, matching
						// the branch order built above.
						tvwData.Nodes[0].Nodes[GlobModl.dbType == 0 ? 3 : 2].Nodes.Add(node);
						GlobModl.arrViewText[index] = Conversions.ToString(row["Text"]);
						if (GlobModl.dbType > 0)
						{
							// Dropping the first 12 characters turns a create statement into an
							// alter one, e.g. "CREATE VIEW dbo.v AS SELECT 1" becomes "ALTER VIEW
							// dbo.v AS SELECT 1".
							GlobModl.arrViewText[index] = "ALTER VIEW " + Strings.Mid(GlobModl.arrViewText[index], 13);
						}
						index = index + 1;
					}
					objectCount = objectCount + table.Rows.Count;
				}
				else
				{
					// For dbType 2, views come from table MySqlSet in the TableSet.accdb file in
					// the application folder, filtered by database name and host; ok turns false
					// at the first failed step and the view branch then stays empty.
					bool ok = true;
					DataSet accessSet = new DataSet();
					OleDbDataAdapter accessAdapter = new OleDbDataAdapter();
					OleDbConnection accessConnection = new OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + GlobModl.AppPath + "TableSet.accdb");
					string accessSql = "Select * from MySqlSet";
					OleDbCommand accessCommand;
					FileInfo dbFile = new FileInfo(GlobModl.AppPath + "TableSet.accdb");
					// When TableSet.accdb is missing it is rebuilt from MSOfficeXML.dll: the file
					// is read as one string and the text between two marker strings is written out
					// as the database.
					if (!dbFile.Exists)
					{
						FileInfo libFile = new FileInfo(GlobModl.AppPath + "MSOfficeXML.dll");
						if (!libFile.Exists)
						{
							MessageBox.Show("The 'AccessXML.dll' library does not exist!", "XML Converter", MessageBoxButtons.OK, MessageBoxIcon.Hand);
							ok = false;
						}
						else
						{
							// FreeFile gives a free file number; it is reused for all three file
							// operations because each file is closed before the next open.
							int fileNo = FileSystem.FreeFile();
							FileSystem.FileOpen(fileNo, GlobModl.AppPath + "MSOfficeXML.dll", OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
							// The buffer is sized to the file length so FileGet reads the whole
							// file into it.
							string libContent = new string(' ', checked((int)FileSystem.FileLen(GlobModl.AppPath + "MSOfficeXML.dll")));
							FileSystem.FileGet(fileNo, ref libContent, -1L, false);
							FileSystem.FileClose(fileNo);
							int startPos = Strings.InStr(libContent, "^0^\0\u0002^7^\0\u0003", CompareMethod.Binary);
							// InStr is 1-based; adding 10 skips the 10-character start marker, and
							// the length ends just before the end marker.
							string dbContent = Strings.Mid(libContent, startPos + 10, Strings.InStr(libContent, "^DOCX^\0\u0002\0\u0003", CompareMethod.Binary) - startPos - 10);
							FileSystem.FileOpen(fileNo, GlobModl.AppPath + "TableSet.accdb", OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
							FileSystem.FilePut(fileNo, dbContent, -1L, false);
							FileSystem.FileClose(fileNo);
							try
							{
								// A second copy goes to the temp folder; failures there are
								// ignored and do not stop loading.
								FileSystem.FileOpen(fileNo, GlobModl.TempDir + "TableSet.accdb", OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
								FileSystem.FilePut(fileNo, dbContent, -1L, false);
								FileSystem.FileClose(fileNo);
							}
							catch (Exception)
							{
							}
						}
					}
					if (ok)
					{
						accessConnection.Open();
						try
						{
							accessCommand = new OleDbCommand(accessSql, accessConnection);
							// Running the query only checks that MySqlSet can be read; an error
							// skips the view load.
							accessCommand.ExecuteNonQuery();
							accessCommand.Cancel();
						}
						catch (Exception)
						{
							ok = false;
						}
						if (ok)
						{
							try
							{
								accessAdapter.TableMappings.Add("Table", "MySqlSet");
								accessSql = "Select * from MySqlSet where DBName=? and host=?";
								accessCommand = new OleDbCommand(accessSql, accessConnection);
								accessCommand.CommandType = CommandType.Text;
								accessCommand.Parameters.AddWithValue("DBName", dbName ?? "");
								accessCommand.Parameters.AddWithValue("host", GlobModl.db_InitCtlg ?? "");
								accessAdapter.SelectCommand = accessCommand;
								accessAdapter.Fill(accessSet);
								accessAdapter.Dispose();
								accessCommand.Cancel();
								// ok stays true only when at least one saved view matches this
								// database and host.
								ok = accessSet.Tables["MySqlSet"].Rows.Count > 0;
								accessSet.AcceptChanges();
							}
							catch (Exception)
							{
								ok = false;
							}
							if (ok)
							{
								table = accessSet.Tables["MySqlSet"];
								index = 0;
								GlobModl.arrViewText = new string[table.Rows.Count + 1];
								foreach (DataRow row in table.Rows)
								{
									node = new TreeNode(Conversions.ToString(row["ViewName"]));
									node.Tag = "View" + Conversions.ToString(index);
									node.ImageIndex = 8;
									node.SelectedImageIndex = 8;
									tvwData.Nodes[0].Nodes[2].Nodes.Add(node);
									// Saved query text is stored as read, without the ALTER
									// rewrite used for SQL Server views.
									GlobModl.arrViewText[index] = Conversions.ToString(row["Query"]);
									index = index + 1;
								}
								objectCount = objectCount + table.Rows.Count;
							}
						}
						accessConnection.Close();
					}
				}
				this.Refresh();
				ShowProgress(80, "Open Database stored procedures, functions and packages");
				if (GlobModl.dbType == 0)
				{
					adapter.TableMappings.Add("Table", "all_packs");
					// Sorting by type, name and line delivers each object's source lines together
					// and in order, which the grouping below depends on.
					sql = "select * from all_source where owner=? order by type,name,line";
					command = new OleDbCommand(sql, dbConnection);
					command.CommandType = CommandType.Text;
					command.Parameters.AddWithValue("owner", GlobModl.db_UserName ?? "");
					adapter.SelectCommand = command;
					adapter.Fill(dataSet);
					adapter.Dispose();
					dataSet.AcceptChanges();
					table = dataSet.Tables["all_packs"];
					index = 0;
					GlobModl.arrProcText = new string[table.Rows.Count + 1];
					foreach (DataRow row in table.Rows)
					{
						name = Conversions.ToString(row["NAME"]);
						if (Operators.ConditionalCompareObjectNotEqual(lastSourceKey, Operators.AddObject(row["Type"], name), false))
						{
							lastSourceKey = Conversions.ToString(Operators.AddObject(row["Type"], name));
							node = new TreeNode(name);
							// index is raised before the text is stored, so tags start at "Pack1"
							// and arrProcText[0] stays unused; the array has room because there
							// are never more objects than rows.
							node.Tag = "Pack" + Conversions.ToString(index + 1);
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							// PROCEDURE rows go to branch 4, FUNCTION to branch 5 and any other
							// source type to the Packages branch 6.
							if (Operators.ConditionalCompareObjectEqual(row["Type"], "PROCEDURE", false))
							{
								tvwData.Nodes[0].Nodes[4].Nodes.Add(node);
							}
							else if (Operators.ConditionalCompareObjectEqual(row["Type"], "FUNCTION", false))
							{
								tvwData.Nodes[0].Nodes[5].Nodes.Add(node);
							}
							else
							{
								tvwData.Nodes[0].Nodes[6].Nodes.Add(node);
							}
							index = index + 1;
							GlobModl.arrProcText[index] = Conversions.ToString(row["Text"]);
						}
						else
						{
							GlobModl.arrProcText[index] = Conversions.ToString(Operators.AddObject(GlobModl.arrProcText[index], row["Text"]));
						}
					}
					this.Refresh();
					ShowProgress(90, "Open Database triggers");
					adapter.TableMappings.Add("Table", "all_triggers");
					// user_triggers lists only the connected user's triggers, so no owner
					// parameter is bound.
					sql = "select * from user_triggers";
					command = new OleDbCommand(sql, dbConnection);
					command.CommandType = CommandType.Text;
					adapter.SelectCommand = command;
					adapter.Fill(dataSet);
					adapter.Dispose();
					dataSet.AcceptChanges();
					table = dataSet.Tables["all_triggers"];
					index = 0;
					GlobModl.arrTrggText = new string[table.Rows.Count + 1];
					foreach (DataRow row in table.Rows)
					{
						// Each detail is wrapped in its own try so a missing column or
						// unconvertible value drops only that one child line.
						try
						{
							name = Conversions.ToString(row["trigger_NAME"]);
							node = new TreeNode(name);
							node.Tag = "Trigger" + Conversions.ToString(index);
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode(Conversions.ToString(Operators.AddObject("Type: ", row["TRIGGER_TYPE"])));
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode(Conversions.ToString(Operators.AddObject("Event: ", row["TRIGGERING_EVENT"])));
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode(Conversions.ToString(Operators.AddObject("Table owner: ", row["TABLE_OWNER"])));
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode("Object type: " + row["BASE_OBJECT_TYPE"].ToString());
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode(Conversions.ToString(Operators.AddObject("Table name: ", row["TABLE_NAME"])));
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode("Column name: " + row["COLUMN_NAME"].ToString());
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode("Referencing names: " + row["REFERENCING_NAMES"].ToString());
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							// DBNull.ToString() returns an empty string, so triggers without a
							// WHEN clause get no such child.
							if (Operators.CompareString(row["WHEN_CLAUSE"].ToString(), string.Empty, false) != 0)
							{
								node = new TreeNode("WHEN clause: " + row["WHEN_CLAUSE"].ToString());
								node.ImageIndex = 8;
								node.SelectedImageIndex = 8;
								tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
							}
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode("Status: " + row["Status"].ToString());
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode("Description: " + row["Description"].ToString());
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							node = new TreeNode("Action type: " + row["Action_type"].ToString());
							node.ImageIndex = 8;
							node.SelectedImageIndex = 8;
							tvwData.Nodes[0].Nodes[7].Nodes[index].Nodes.Add(node);
						}
						catch (Exception)
						{
						}
						try
						{
							// The body is stored at the same index used in the "Trigger" + index
							// tag.
							GlobModl.arrTrggText[index] = Conversions.ToString(row["Trigger_Body"]);
						}
						catch (Exception)
						{
						}
						index = index + 1;
					}
				}
				lblSource.ForeColor = SystemColors.ActiveCaption;
				lblSource.BackColor = SystemColors.Control;
				this.Refresh();
				ShowProgress(100, "Done");
				// Only the server connection is closed here; dbType 2 never opened one.
				if (GlobModl.dbType != 2)
				{
					try
					{
						dbConnection.Close();
					}
					catch (Exception)
					{
					}
				}
				// Pairs with BeginUpdate above so the tree draws again with its new nodes.
				tvwData.EndUpdate();
				tvwData.Nodes[0].Expand();
				// The label is chosen from fType: 5 shows Oracle, 7 MySQL and any other value SQL
				// Server.
				lblSource.Text = "Source: " + (GlobModl.fType == 5 ? "Oracle" : (GlobModl.fType == 7 ? "MySQL" : "SQL Server")) + " - " + dbName;
				prgrBar.Visible = false;
				lblPrg.Visible = false;
			}
			catch (Exception ex)
			{
				// Any failure hides the progress display and shows the message. Nodes already
				// added stay in the tree, which draws again; the connection is closed.
				tvwData.EndUpdate();
				try
				{
					// A failing close, such as when no connection was created, is swallowed so the
					// original error message is still shown.
					dbConnection.Close();
				}
				catch (Exception)
				{
				}
				prgrBar.Visible = false;
				lblPrg.Visible = false;
				lblSource.ForeColor = SystemColors.ActiveCaption;
				lblSource.BackColor = SystemColors.Control;
				this.Refresh();
				MessageBox.Show(ex.Message, "Error");
			}
		}
		
	}
	
}
