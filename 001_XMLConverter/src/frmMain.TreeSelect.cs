/*
 * Reacts to a selection in the database tree by reading a type prefix from the node's Tag and
 * running the matching branch. Table, view and synonym nodes load the table and bind it to either
 * the DataGrid or the DataGridView. Fields, Constraints, Indexes and Properties nodes query the
 * catalog once and add the results as child nodes. Package and trigger nodes show stored script
 * text, and the root node hides the grids. All branches share the form's dbConnection, dsSource
 * and GlobModl state. GlobModl.tableName is overwritten before each load, so FillTable and
 * FillTableForEdit read whichever table was selected last.
 */
namespace XMLConverter
{
	using System;
	using System.Data;
	using System.Data.OleDb;
	using System.Xml.Schema;
	using System.Xml.Serialization;
	using Microsoft.VisualBasic;
	using Microsoft.VisualBasic.CompilerServices;
	using System.ComponentModel;
	using System.Data.Common;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Runtime.CompilerServices;
	public partial class frmMain : System.Windows.Forms.Form
	{

		// Manage Nodes in TreeView
		private void tvwData_AfterSelect(object sender, TreeViewEventArgs e)
		{
			DataTable schemaTable = null;
			OleDbDataAdapter adapter = new OleDbDataAdapter();
			string tag = Conversions.ToString(e.Node.Tag);
			// The first five characters pick the branch. "Table" and "View" tags are matched on
			// this prefix, and the view's array index follows from the fifth character on: a tag
			// "View3" gives index 3.
			string nodeType = Strings.Mid(tag, 1, 5);

			// A tag that yields no characters marks a node with no action, so nothing on the form
			// changes.
			if (nodeType == "")
			{
				return;
			}

			pnlScript.Visible = false;
			// nodeType holds only five characters, so "Synonym" must be compared against the whole
			// tag.
			if (nodeType == "Table" || Strings.Mid(nodeType, 1, 4) == "View" || tag == "Synonym")
			{
				string errorHint = "";
				try
				{
					// Open Data Grid
					DataGrid grid = DataGrid1;
					grid.Tag = "";
					e.Node.Checked = true;
					GlobModl.tableName = e.Node.Text;
					prgrBar.Visible = true;
					lblPrg.Visible = true;
					ShowProgress(10, "Open Source in Data Grid");
					// When fType is 5, tables are loaded through FillTableForEdit. Views and
					// synonyms always use FillTable.
					if (GlobModl.fType == 5 && nodeType == "Table")
					{
						FillTableForEdit();
					}
					else
					{
						FillTable();
					}

					// Script
					if (nodeType == "Table" || Strings.Mid(nodeType, 1, 4) == "View")
					{
						pnlScript.Visible = true;
						lblScript.Text = (nodeType == "Table" ? "Table - " : "View - ") + e.Node.Text;
						btnScript.Visible = true;
						if (nodeType == "Table")
						{
							rchScript.Text = "SELECT * FROM " + GlobModl.tableName;
							btnScript.Text = "Run";
							// errorHint is set here so that a failure later in the load is
							// reported with a prompt to edit the script shown.
							errorHint = "Please adjust the SQL script.\n";
						}
						else
						{
							// The view's SQL comes from arrViewText at the index in the tag. That
							// index is also kept in lblScript.Tag for the Save button.
							rchScript.Text = GlobModl.arrViewText[Conversions.ToInteger(Strings.Mid(tag, 5))];
							btnScript.Text = "Save";
							errorHint = "Please adjust the view SQL script.\n";
							lblScript.Tag = Conversions.ToInteger(Strings.Mid(tag, 5));
						}
						// The text box is made 23 pixels shorter than the panel that holds it.
						rchScript.Height = checked(pnlScript.Height - 23);
						rchScript.Focus();
					}
					else
					{
						TabControl1.SelectedTab = TabPage1;
					}

					editState = 0;
					ShowProgress(30, "Open " + GlobModl.tableName + " Source in Data Grid");
					grid.Visible = true;
					// These steps restore a collapsed splitter layout. A left panel under 25
					// pixels grows to 40, and a grid under 30 pixels grows to 30 with the tree
					// taking the rest of the left panel.
					if (pnlLeft.Width < 25)
					{
						pnlLeft.Width = 40;
					}

					if (grid.Width < 30)
					{
						grid.Width = 30;
						tvwData.Width = checked(pnlLeft.Width - 30);
					}

					ShowProgress(70, "Open " + GlobModl.tableName + " in Data Grid");

					// With MultipleTables set, the older DataGrid is bound to the whole dsSource
					// through the table name. Otherwise the DataGridView path below binds a single
					// table.
					if (GlobModl.MultipleTables)
					{
						grid.SetDataBinding(dsSource, GlobModl.tableName);
						grid.Dock = DockStyle.Fill;
						DataGridView1.Dock = DockStyle.None;
						btnOptions.Enabled = false;
						btnPrint.Enabled = false;
						btnFilter.Enabled = false;
						grid.BackgroundColor = Color.Lavender;
						grid.CaptionBackColor = Color.SlateBlue;
						grid.CaptionForeColor = Color.LemonChiffon;
						grid.ParentRowsBackColor = Color.Lavender;
						grid.ParentRowsForeColor = Color.SlateBlue;
						// The grid is editable only for tables when fType is above 4. Views and
						// synonyms stay read-only.
						grid.ReadOnly = !(GlobModl.fType > 4 && nodeType == "Table");
						ShowProgress(90, "Open " + GlobModl.tableName + " in Data Grid");

						grid.Name = "DataGrid1";
						grid.CaptionText = GlobModl.tableName;
						// Per-column state from the previously shown table is reset.
						// arrColumnState is cleared for its first 256 entries and no column is
						// marked as last used.
						Array.Clear(arrColumnState, 0, 256);
						lastColumnIndex = -1;
						DataGrid1.TableStyles.Clear();
						// The CurrencyManager supplies the PropertyDescriptors that
						// DataGridTextBoxColumn needs to bind each column.
						CurrencyManager manager = (CurrencyManager)this.BindingContext[dsSource.Tables[GlobModl.tableName]];
						DataGridTableStyle tableStyle = new DataGridTableStyle();
						tableStyle.MappingName = GlobModl.tableName;
						tableStyle.BackColor = Color.White;
						tableStyle.ForeColor = Color.DarkSlateBlue;
						tableStyle.GridLineColor = Color.MediumSlateBlue;
						tableStyle.HeaderBackColor = Color.Lavender;
						tableStyle.HeaderForeColor = Color.MediumSlateBlue;
						tableStyle.AlternatingBackColor = Color.LightGray;
						tableStyle.RowHeaderWidth = 10;

						GridColumnStylesCollection columnStyles = tableStyle.GridColumnStyles;
						DataTable table = dsSource.Tables[GlobModl.tableName];
						int columnIndex = 0;
						foreach (DataColumn column in table.Columns)
						{
							// The column loop stops at ROWID. That column and any after it get no
							// column style and so are not shown.
							if (GlobModl.fType == 5 && Strings.UCase(column.ColumnName) == "ROWID")
							{
								break;
							}
							// The type name is passed without its namespace: "System.String" from
							// the eighth character gives "String". The returned code then picks
							// the style, with 0 for a memo column, 5 for a check box and 1 for a
							// catalog lookup on editable tables.
							int columnType = XlsColDataType(Strings.Mid(column.DataType.ToString(), 8));
							if (columnType == 0)
							{
								columnStyles.Add(new DataGridMemoColumn(column.ColumnName));
							}
							else if (columnType == 1 && GlobModl.fType == 5 && nodeType == "Table")
							{
								// For each code-1 column of an editable table, the connection is
								// reopened and user_tab_columns is asked for that column's
								// DATA_TYPE. A LONG column gets a memo style and any other type
								// gets a text box.
								try
								{
									dbConnection.Close();
								}
								catch (Exception)
								{
								}
								dbConnection = new OleDbConnection(GlobModl.strConn);
								dbConnection.Open();
								DataSet dsColumn = new DataSet();
								OleDbDataAdapter columnAdapter = new OleDbDataAdapter();
								columnAdapter.TableMappings.Add("Table", GlobModl.tableName + "Schema");
								OleDbCommand command = new OleDbCommand("select DATA_TYPE,COLUMN_NAME from user_tab_columns where table_name=? and COLUMN_NAME=?", dbConnection);
								command.CommandType = CommandType.Text;
								command.Parameters.AddWithValue("table_name", GlobModl.tableName);
								// The column name is upper-cased here, and the table name is
								// passed as it is.
								command.Parameters.AddWithValue("column_name", Strings.UCase(column.ColumnName));
								columnAdapter.SelectCommand = command;
								columnAdapter.Fill(dsColumn);
								columnAdapter.Dispose();
								dsColumn.AcceptChanges();
								schemaTable = dsColumn.Tables[GlobModl.tableName + "Schema"];
								command.Cancel();
								if (Operators.ConditionalCompareObjectEqual(schemaTable.Rows[0][0], "LONG", false))
								{
									columnStyles.Add(new DataGridMemoColumn(column.ColumnName));
								}
								else
								{
									columnStyles.Add(new DataGridTextBoxColumn(manager.GetItemProperties()[column.ColumnName]));
								}
								dbConnection.Close();
							}
							else if (columnType == 5)
							{
								columnStyles.Add(new DataGridBoolColumn());
							}
							else
							{
								columnStyles.Add(new DataGridTextBoxColumn(manager.GetItemProperties()[column.ColumnName]));
							}
							// columnIndex follows Add, so it always addresses the style just added
							// by whichever branch ran.
							columnStyles[columnIndex].MappingName = column.ColumnName;
							columnStyles[columnIndex].HeaderText = column.ColumnName;
							columnStyles[columnIndex].NullText = string.Empty;
							columnIndex = checked(columnIndex + 1);
						}

						DataGrid1.TableStyles.Add(tableStyle);
						// Edit tracking starts at cell (0,0). An empty table has no cell to read,
						// so it is flagged and editedRow is set to row 0.
						if (GlobModl.fType > 4 && nodeType == "Table")
						{
							currentRow = 0;
							currentColumn = 0;
							if (dsSource.Tables[GlobModl.tableName].Rows.Count == 0)
							{
								currentCellValue = null;
								isTableEmpty = true;
								editedRow = currentRow;
							}
							else
							{
								isTableEmpty = false;
								// DataGrid's indexer returns DBNull for an empty cell. That case
								// is stored as null, and any other value as its string form.
								if (Information.IsDBNull(DataGrid1[currentRow, currentColumn]))
								{
									currentCellValue = null;
								}
								else
								{
									currentCellValue = Conversions.ToString(DataGrid1[currentRow, currentColumn]);
								}
							}
						}
					}
					else
					{
						TabControl1.Visible = false;
						lblOpenTable.Visible = true;
						lblOpenTable.BringToFront();
						// Refresh paints the "open table" label at once. The binding below runs on
						// the UI thread, so without it the label would not appear until the
						// binding finished.
						this.Refresh();
						lblOpenTable.Top = checked((int)Math.Round(tvwData.Height / 2.0));
						lblOpenTable.Left = checked(Splitter1.Left + 10);
						// Mono's DataGridView throws when its source changes under it, so it is unbound
						// first.
						DataGridView1.DataSource = null;
						BindingSource1.DataSource = dsSource.Tables[GlobModl.tableName];
						BindingNavigator1.BindingSource = BindingSource1;
						DataGridView1.DataSource = BindingSource1;
						TabControl1.Visible = true;
						lblOpenTable.Visible = false;
						grid.Dock = DockStyle.None;
						DataGridView1.Dock = DockStyle.Bottom;
						DataGridView1.Visible = true;
						BindingNavigator1.Visible = true;
						btnOptions.Enabled = true;
						btnPrint.Enabled = true;
						btnFilter.Enabled = true;
						lblDGVTitle.Text = GlobModl.tableName;
						foreach (DataGridViewColumn gridColumn in DataGridView1.Columns)
						{
							// Columns that come from the new binding get the sort and options hint
							// and the column context menu.
							gridColumn.ToolTipText = "Left click - Sort" + "\n" + "Right click - Options";
							gridColumn.HeaderCell.ContextMenuStrip = menuColumn;
						}
					}
					ShowProgress(100, "Done");
					prgrBar.Visible = false;
					lblPrg.Visible = false;
				}
				catch (Exception ex)
				{
					// On failure the node is unchecked again, so a checked node means its table
					// loaded.
					e.Node.Checked = false;
					prgrBar.Visible = false;
					lblPrg.Visible = false;
					// The driver's message is matched by substring. A message containing both
					// "Oracle" and "not supported" gets a fixed explanation about unsupported data
					// types.
					if (Strings.InStr(ex.Message, "Oracle", CompareMethod.Binary) > 0 && Strings.InStr(ex.Message, "not supported", CompareMethod.Binary) > 0)
					{
						MessageBox.Show("Datatypes such as CLOB, BLOB, BFILE, NCHAR, NCLOB, NVARCHAR2" + "\n" + "(which were introduced with Oracle 8.x) are not supported using this" + "\n" + "version or earlier versions of the Microsoft driver and provider for" + "\n" + "Oracle.", "Database Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
					else if (Strings.InStr(ex.Message, "ORA-00942", CompareMethod.Binary) > 0 && Strings.Mid(tag, 1, 4) == "View")
					{
						TabControl1.SelectedTab = TabPage2;
						pnlScript.Visible = true;
						btnScript.Visible = true;
						lblScript.Text = "New View - " + e.Node.Text;
						lblScript.Tag = Conversions.ToInteger(Strings.Mid(tag, 5));
						rchScript.Text = "select * from ...";
						rchScript.Height = checked(pnlScript.Height - 23);
						rchScript.Focus();
					}
					else
					{
						// Any other error shows the branch's hint, which is empty for synonyms,
						// followed by the driver message.
						MessageBox.Show(errorHint + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					}
				}
			}

			// Fields
			if (Strings.Mid(tag, 1, 6) == "Fields")
			{
				// When GlobModl.bConsoleAppExprd is set, the registration form is shown modally
				// and the handler returns without filling the node. The Constraints, Indexes,
				// Properties and Pack/Trigger branches below do the same.
				if (GlobModl.bConsoleAppExprd)
				{
					if (DataGrid1.DataSource != null) DataGrid1.Focus(); // unbound, it throws on leaving under Mono
					frmRegister registerForm = new frmRegister();
					registerForm.curAppName = "XML Converter";
					registerForm.frmNumber = "48572";
					registerForm.frmHeight = 1024;
					registerForm.ShowDialog();
					registerForm.Dispose();
					return;
				}
				try
				{
					// The catalog is queried only while the node has no children. Selecting it
					// again reuses the nodes already built.
					if (e.Node.Nodes.Count == 0)
					{
						// The table name follows the first seven characters: "Fields" and one
						// more.
						GlobModl.tableName = Strings.Mid(tag, 8);
						try
						{
							dbConnection.Close();
						}
						catch (Exception)
						{
						}

						if (GlobModl.dbType != 2)
						{
							try
							{
								dbConnection.Close();
							}
							catch (Exception)
							{
							}
							dbConnection = new OleDbConnection(GlobModl.strConn);
							dbConnection.Open();
							DataSet dsFields = new DataSet();
							adapter.TableMappings.Add("Table", GlobModl.tableName + "Schema");
							OleDbCommand command;
							// dbType 0 reads user_tab_columns by table name. Other types read
							// syscolumns joined to systypes by object id, which is taken from the
							// parent node's tag from the sixth character on.
							if (GlobModl.dbType == 0)
							{
								command = new OleDbCommand("select * from user_tab_columns where table_name=? order by column_id", dbConnection);
								command.Parameters.AddWithValue("table_name", GlobModl.tableName);
							}
							else
							{
								command = new OleDbCommand("select a.colid, a.name, a.xtype as typeID, b.name as typeName, a.length, a.prec, a.scale, a.isnullable, a.cdefault as defaultID, a.domain as domainID, a.offset, a.status, a.iscomputed from syscolumns a, systypes b where a.id=? and a.xtype=b.xtype and b.xtype=b.xusertype order by a.colid", dbConnection);
								command.Parameters.AddWithValue("id", Strings.Mid(Conversions.ToString(e.Node.Parent.Tag), 6) ?? string.Empty);
							}
							command.CommandType = CommandType.Text;
							adapter.SelectCommand = command;
							adapter.Fill(dsFields);
							adapter.Dispose();
							dsFields.AcceptChanges();
							schemaTable = dsFields.Tables[GlobModl.tableName + "Schema"];
						}

						int fieldIndex = 0;
						foreach (DataRow row in schemaTable.Rows)
						{
							// Each catalog row becomes a field node named by COLUMN_NAME or NAME,
							// depending on dbType. Every other column of that row becomes a child
							// "caption = value" node.
							TreeNode fieldNode = new TreeNode(Conversions.ToString(row[GlobModl.dbType == 0 ? "COLUMN_NAME" : "NAME"]));
							fieldNode.ImageIndex = 7;
							fieldNode.SelectedImageIndex = 7;
							e.Node.Nodes.Add(fieldNode);
							foreach (DataColumn column in schemaTable.Columns)
							{
								// Name columns are skipped because the field node already shows
								// them.
								if (column.ColumnName != "COLUMN_NAME" && column.ColumnName != "TABLE_NAME" && column.ColumnName != "name" && column.ColumnName != "colid")
								{
									string value = row[column].ToString();
									// Underscores become spaces in the caption, so DATA_LENGTH
									// with value 22 is shown as "DATA LENGTH = 22".
									string caption = Strings.Replace(column.ColumnName, "_", " ", 1, -1, CompareMethod.Binary);
									if (column.ColumnName == "iscomputed")
									{
										// Flag columns are turned into words. "0" reads as
										// Noncomputed or False, and any other value reads as
										// Computed or True.
										value = value == "0" ? "Noncomputed" : "Computed";
									}
									else if (column.ColumnName == "isnullable")
									{
										value = value == "0" ? "False" : "True";
									}
									else if (column.ColumnName == "prec")
									{
										caption = "precision";
									}

									TreeNode propertyNode = new TreeNode(caption + " = " + value);
									propertyNode.ImageIndex = 7;
									propertyNode.SelectedImageIndex = 7;
									e.Node.Nodes[fieldIndex].Nodes.Add(propertyNode);
								}
							}
							// The node started empty, so fieldIndex matches the position of the
							// field node just added.
							fieldIndex = checked(fieldIndex + 1);
						}
						if (GlobModl.dbType != 2)
						{
							dbConnection.Close();
						}
					}
				}
				catch (Exception ex)
				{
					Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly, null);
				}
			}

			// Constraints
			if (Strings.Mid(tag, 1, 11) == "Constraints")
			{
				if (GlobModl.bConsoleAppExprd)
				{
					if (DataGrid1.DataSource != null) DataGrid1.Focus(); // unbound, it throws on leaving under Mono
					frmRegister registerForm = new frmRegister();
					registerForm.curAppName = "XML Converter";
					registerForm.frmNumber = "48572";
					registerForm.frmHeight = 1024;
					registerForm.ShowDialog();
					registerForm.Dispose();
					return;
				}
				try
				{
					if (e.Node.Nodes.Count == 0)
					{
						// The table name follows "Constraints" and one more character. Only dbType
						// 0 builds this list.
						GlobModl.tableName = Strings.Mid(tag, 13);

						// Constraint List
						if (GlobModl.dbType == 0)
						{
							// Open the connection
							try
							{
								dbConnection.Close();
							}
							catch (Exception)
							{
							}

							dbConnection = new OleDbConnection(GlobModl.strConn);
							dbConnection.Open();

							// Filling a dataset with the command results
							DataSet dsConstraints = new DataSet();
							adapter.TableMappings.Add("Table", GlobModl.tableName + "Constraint");
							// Rows are ordered by type, constraint name and column position. All
							// rows of one constraint therefore come together, so a change of name
							// starts a new constraint node.
							OleDbCommand command = new OleDbCommand("select a.CONSTRAINT_NAME, a.CONSTRAINT_TYPE, b.COLUMN_NAME, a.SEARCH_CONDITION, a.R_CONSTRAINT_NAME, a.DELETE_RULE , a.Status, a.DEFERRABLE, a.LAST_CHANGE from USER_CONSTRAINTS a, USER_CONS_COLUMNS b where a.TABLE_NAME = ? and a.OWNER=? and a.TABLE_NAME = b.TABLE_NAME and a.CONSTRAINT_NAME = b.CONSTRAINT_NAME order by a.CONSTRAINT_TYPE, a.CONSTRAINT_NAME, b.POSITION", dbConnection);
							command.CommandType = CommandType.Text;
							command.Parameters.AddWithValue("table_name", GlobModl.tableName ?? string.Empty);
							command.Parameters.AddWithValue("owner", GlobModl.db_UserName ?? string.Empty);
							adapter.SelectCommand = command;
							adapter.Fill(dsConstraints);
							adapter.Dispose();
							dsConstraints.AcceptChanges();

							// Set the reference
							schemaTable = dsConstraints.Tables[GlobModl.tableName + "Constraint"];
							if (schemaTable.Rows.Count != 0)
							{
								string lastConstraintName = "";
								int constraintIndex = 0;
								foreach (DataRow row in schemaTable.Rows)
								{
									// The DataColumnCollection indexer falls back to a
									// case-insensitive match, so "Constraint_NAME" finds
									// CONSTRAINT_NAME.
									if (lastConstraintName != row[schemaTable.Columns["Constraint_NAME"]].ToString())
									{
										lastConstraintName = row[schemaTable.Columns["Constraint_NAME"]].ToString();
										string[,] details = new string[10, 3];

										TreeNode constraintNode = new TreeNode(ConstraintTypeName(row[schemaTable.Columns["Constraint_TYPE"]].ToString()) + " : " + lastConstraintName);
										constraintNode.ImageIndex = 5;
										constraintNode.SelectedImageIndex = 5;
										e.Node.Nodes.Add(constraintNode);
										int detailIndex = 0;

										foreach (DataColumn column in schemaTable.Columns)
										{
											if (column.ColumnName != "CONSTRAINT_NAME" && column.ColumnName != "CONSTRAINT_TYPE")
											{
												// Reference constraints ("R") hide SEARCH_CONDITION.
												// All other types hide R_CONSTRAINT_NAME.
												bool isReference = row[schemaTable.Columns["Constraint_TYPE"]].ToString() == "R";
												if (!(!isReference && column.ColumnName == "R_CONSTRAINT_NAME" || isReference && column.ColumnName == "SEARCH_CONDITION"))
												{
													// Captions are lower-cased with spaces and then
													// given a capital first letter. DELETE_RULE becomes
													// "Delete rule = ", and R_CONSTRAINT_NAME becomes
													// "Related constraint = ".
													details[detailIndex, 1] = Strings.LCase(Strings.Replace(column.ColumnName == "R_CONSTRAINT_NAME" ? "Related constraint" : column.ColumnName, "_", " ", 1, -1, CompareMethod.Binary)) + " = ";
													details[detailIndex, 1] = Strings.UCase(Strings.Mid(details[detailIndex, 1], 1, 1)) + Strings.Mid(details[detailIndex, 1], 2);
													// An empty value, which includes DBNull, is shown as
													// "Null".
													if (row[column].ToString() == string.Empty)
													{
														details[detailIndex, 2] = "Null";
													}
													else
													{
														details[detailIndex, 2] = row[column].ToString();
													}
													string referencedTable = "";

													// For a related constraint, USER_CONSTRAINTS is
													// queried again for the table that owns the
													// referenced constraint. The node then reads
													// "Related constraint = NAME into TABLE".
													if (column.ColumnName == "R_CONSTRAINT_NAME")
													{
														// Get the name of table for referential validation
														OleDbDataAdapter referenceAdapter = new OleDbDataAdapter();
														referenceAdapter.TableMappings.Add("Table", GlobModl.tableName + "_Constraint");
														OleDbCommand referenceCommand = new OleDbCommand("select table_name from USER_CONSTRAINTS where CONSTRAINT_NAME=?", dbConnection);
														referenceCommand.CommandType = CommandType.Text;
														referenceCommand.Parameters.AddWithValue("constraint_name", details[detailIndex, 2]);
														referenceAdapter.SelectCommand = referenceCommand;
														DataTable referenceTable = dsConstraints.Tables[GlobModl.tableName + "_Constraint"];
														// Fill appends to an existing table of the same
														// name. The earlier lookup is cleared first so that
														// Rows[0] belongs to this constraint.
														if (referenceTable != null)
														{
															referenceTable.Clear();
														}
														referenceAdapter.Fill(dsConstraints);
														referenceAdapter.Dispose();
														dsConstraints.AcceptChanges();
														referenceTable = dsConstraints.Tables[GlobModl.tableName + "_Constraint"];
														DataRow referenceRow = referenceTable.Rows[0];
														referencedTable = " into " + referenceRow[referenceTable.Columns[0]].ToString();
													}

													TreeNode detailNode;
													// COLUMN_NAME is the first column that is not
													// skipped, so the column node is always child 0 of
													// its constraint. It is labelled in the plural
													// because later rows may extend it.
													if (details[detailIndex, 1] == "Column name = ")
													{
														detailNode = new TreeNode("Column names = " + details[detailIndex, 2]);
													}
													else
													{
														detailNode = new TreeNode(details[detailIndex, 1] + details[detailIndex, 2] + referencedTable);
													}
													detailNode.ImageIndex = 5;
													detailNode.SelectedImageIndex = 5;
													e.Node.Nodes[constraintIndex].Nodes.Add(detailNode);
												}
											}
											// detailIndex also advances for skipped columns, so
											// each column keeps a fixed slot in the ten-row
											// details array.
											detailIndex = checked(detailIndex + 1);
										}
										constraintIndex = checked(constraintIndex + 1);
									}
									else
									{
										// A repeated constraint name means another column of a
										// multi-column constraint. Its name is appended to child 0
										// of the previous node, so a key over ID and CODE reads
										// "Column names = ID, CODE".
										TreeNode columnsNode = e.Node.Nodes[checked(constraintIndex - 1)].Nodes[0];
										columnsNode.Text = columnsNode.Text + ", " + row[schemaTable.Columns["COLUMN_NAME"]].ToString();
									}
								}
							}
							dbConnection.Close();
						}
					}
				}
				catch (Exception)
				{
				}
			}

			// Indexes
			if (Strings.Mid(tag, 1, 7) == "Indexes")
			{
				if (GlobModl.bConsoleAppExprd)
				{
					if (DataGrid1.DataSource != null) DataGrid1.Focus(); // unbound, it throws on leaving under Mono
					frmRegister registerForm = new frmRegister();
					registerForm.curAppName = "XML Converter";
					registerForm.frmNumber = "48572";
					registerForm.frmHeight = 1024;
					registerForm.ShowDialog();
					registerForm.Dispose();
					return;
				}
				try
				{
					if (e.Node.Nodes.Count == 0)
					{
						// The table name follows "Indexes" and one more character. Only dbType 0
						// builds this list.
						GlobModl.tableName = Strings.Mid(tag, 9);

						// Index List
						if (GlobModl.dbType == 0)
						{
							// Open the connection
							try
							{
								dbConnection.Close();
							}
							catch (Exception)
							{
							}

							dbConnection = new OleDbConnection(GlobModl.strConn);
							dbConnection.Open();

							// Filling a dataset with the command results
							DataSet dsIndexes = new DataSet();
							adapter.TableMappings.Add("Table", GlobModl.tableName + "Index");
							// Ordering by index name and column position keeps each index's
							// columns consecutive and in key order. The grouping below depends on
							// this.
							OleDbCommand command = new OleDbCommand("select a.index_name, b.COLUMN_POSITION, b.column_name, b.DESCEND, a.index_type, a.uniqueness, a.compression, a.status from user_indexes a, USER_IND_COLUMNS b where a.table_name=b.table_name and a.index_name=b.index_name and a.table_name=? and a.table_owner=? order by a.index_name, b.COLUMN_POSITION", dbConnection);
							command.CommandType = CommandType.Text;
							command.Parameters.AddWithValue("table_name", GlobModl.tableName ?? string.Empty);
							command.Parameters.AddWithValue("table_owner", GlobModl.db_UserName ?? string.Empty);
							adapter.SelectCommand = command;
							adapter.Fill(dsIndexes);
							adapter.Dispose();
							dsIndexes.AcceptChanges();

							// Set the reference
							schemaTable = dsIndexes.Tables[GlobModl.tableName + "Index"];
							if (schemaTable.Rows.Count != 0)
							{
								string lastIndexName = "";
								int indexNumber = 0;
								foreach (DataRow row in schemaTable.Rows)
								{
									if (lastIndexName != row[schemaTable.Columns["index_name"]].ToString())
									{
										lastIndexName = row[schemaTable.Columns["index_name"]].ToString();
										string[,] details = new string[9, 3];

										TreeNode indexNode = new TreeNode(lastIndexName);
										indexNode.ImageIndex = 3;
										indexNode.SelectedImageIndex = 3;
										e.Node.Nodes.Add(indexNode);
										int detailIndex = 0;

										foreach (DataColumn column in schemaTable.Columns)
										{
											// index_name and column_position are left out because
											// the node label and the column ordering already carry
											// them.
											if (Strings.LCase(column.ColumnName) != "index_name" && Strings.LCase(column.ColumnName) != "column_position")
											{
												// Captions follow the same form as for constraints.
												// UNIQUENESS with value UNIQUE reads "Uniqueness =
												// UNIQUE".
												details[detailIndex, 1] = Strings.LCase(Strings.Replace(column.ColumnName, "_", " ", 1, -1, CompareMethod.Binary)) + " = ";
												details[detailIndex, 1] = Strings.UCase(Strings.Mid(details[detailIndex, 1], 1, 1)) + Strings.Mid(details[detailIndex, 1], 2);
												if (row[column].ToString() == string.Empty)
												{
													details[detailIndex, 2] = "Null";
												}
												else
												{
													details[detailIndex, 2] = row[column].ToString();
												}

												TreeNode detailNode;
												if (details[detailIndex, 1] == "Column name = ")
												{
													detailNode = new TreeNode("Column names = " + details[detailIndex, 2]);
												}
												else
												{
													detailNode = new TreeNode(details[detailIndex, 1] + details[detailIndex, 2]);
												}
												detailNode.ImageIndex = 3;
												detailNode.SelectedImageIndex = 3;
												e.Node.Nodes[indexNumber].Nodes.Add(detailNode);
												detailIndex = checked(detailIndex + 1);
											}
										}
										indexNumber = checked(indexNumber + 1);
									}
									else
									{
										// A repeated index name adds its column to the index's
										// first child, which is always the column-name node.
										TreeNode columnsNode = e.Node.Nodes[checked(indexNumber - 1)].Nodes[0];
										columnsNode.Text = columnsNode.Text + ", " + row[schemaTable.Columns["COLUMN_NAME"]].ToString();
									}
								}
							}
							dbConnection.Close();
						}
					}
				}
				catch (Exception)
				{
				}
			}

			// Properties
			if (Strings.Mid(tag, 1, 10) == "Properties")
			{
				if (GlobModl.bConsoleAppExprd)
				{
					if (DataGrid1.DataSource != null) DataGrid1.Focus(); // unbound, it throws on leaving under Mono
					frmRegister registerForm = new frmRegister();
					registerForm.curAppName = "XML Converter";
					registerForm.frmNumber = "48572";
					registerForm.frmHeight = 1024;
					registerForm.ShowDialog();
					registerForm.Dispose();
					return;
				}
				try
				{
					if (e.Node.Nodes.Count == 0)
					{
						// The table name follows "Properties" and one more character. The whole
						// table is loaded into dsSource so that it can be counted.
						GlobModl.tableName = Strings.Mid(tag, 12);

						// Number of Columns
						if (GlobModl.fType == 5)
						{
							FillTableForEdit();
						}
						else
						{
							FillTable();
						}
						// An Oracle table is read with its ROWID, which is not counted.
						TreeNode propertyNode = new TreeNode("Columns = " + Conversions.ToString(checked(dsSource.Tables[GlobModl.tableName].Columns.Count - (GlobModl.fType == 5 ? 1 : 0))));
						propertyNode.ImageIndex = 1;
						propertyNode.SelectedImageIndex = 1;
						e.Node.Nodes.Add(propertyNode);

						// Number of Rows
						propertyNode = new TreeNode("Rows = " + Conversions.ToString(dsSource.Tables[GlobModl.tableName].Rows.Count));
						propertyNode.ImageIndex = 1;
						propertyNode.SelectedImageIndex = 1;
						e.Node.Nodes.Add(propertyNode);
					}
				}
				catch (Exception)
				{
				}
			}

			// Pack
			if (Strings.Mid(tag, 1, 4) == "Pack" || Strings.Mid(tag, 1, 7) == "Trigger")
			{
				if (GlobModl.bConsoleAppExprd)
				{
					if (DataGrid1.DataSource != null) DataGrid1.Focus(); // unbound, it throws on leaving under Mono
					frmRegister registerForm = new frmRegister();
					registerForm.curAppName = "XML Converter";
					registerForm.frmNumber = "48572";
					registerForm.frmHeight = 1024;
					registerForm.ShowDialog();
					registerForm.Dispose();
					return;
				}
				try
				{
					// Package and trigger text comes from arrProcText or arrTrggText, at the index
					// after "Pack" or after "Trigger". The run/save button is hidden, so this text
					// is only shown.
					TabControl1.SelectedTab = TabPage2;
					pnlScript.Visible = true;
					btnScript.Visible = false;
					if (Strings.Mid(tag, 1, 4) == "Pack")
					{
						rchScript.Text = GlobModl.arrProcText[Conversions.ToInteger(Strings.Mid(tag, 5))];
					}
					else
					{
						rchScript.Text = GlobModl.arrTrggText[Conversions.ToInteger(Strings.Mid(tag, 8))];
					}
					// The label takes the parent's text minus its last character. A parent
					// labelled "Triggers" gives "Trigger - " followed by the node's name.
					lblScript.Text = Strings.Mid(e.Node.Parent.Text, 1, checked(Strings.Len(e.Node.Parent.Text) - 1)) + " - " + e.Node.Text;
					rchScript.Height = checked(pnlScript.Height - 23);
					rchScript.Focus();
				}
				catch (Exception)
				{
				}
			}

			// Root
			if (tag == "Root")
			{
				DataGrid1.Visible = false;
				XMLVw.Visible = false;
				lblTarget.Text = "Target";
			}
		}
	}
}
