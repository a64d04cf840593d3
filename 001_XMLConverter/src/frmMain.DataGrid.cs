/*
 * Handles the main form's DataGrid events and adds new view nodes to the object tree. The
 * cell-change, click and key handlers act only when a table is chosen, fType is above 4 and the
 * bound table's Prefix is "Table". They share selectedRow, currentRow, currentColumn,
 * currentCellValue, editedRow and isTableEmpty, while the grid's Tag records whether a header sort
 * is active. Pressing Delete removes the current row in the database by ROWID, commits, then drops
 * the row from the DataSet and rebinds the grid. CreateNewView asks for a name, checks it against
 * the tree's object groups and adds a view node with an empty script slot.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace XMLConverter
{
	public partial class frmMain : Form
	{
		/// <summary>
		/// Remembers the newly current cell and its value, so the next cell change can save the
		/// cell being left.
		/// </summary>
		private void DataGrid1_CurrentCellChanged(object sender, EventArgs e)
		{
			bool flag;
			if (GlobModl.tableName == null)
			{
				return;
			}
			if (GlobModl.fType > 4 & Operators.CompareString(dsSource.Tables[GlobModl.tableName].Prefix, "Table", false) == 0)
			{
				try
				{
					// Clears the row highlight left by an earlier click, whose row the Click
					// handler stores in selectedRow.
					if (selectedRow <= dsSource.Tables[0].Rows.Count)
					{
						DataGrid1.UnSelect(selectedRow);
					}
					// MouseDown sets Tag to "sort" after a header click, and a non-empty Tag keeps
					// the grid read-only so cells cannot be edited while it is sorted.
					DataGrid1.ReadOnly = Operators.ConditionalCompareObjectNotEqual(DataGrid1.Tag, "", false);
					flag = true;
					// With fType 5 the cell being left is written to the database, and a false
					// result means the save failed.
					if (GlobModl.fType == 5)
					{
						flag = SaveCellToDatabase();
					}
					if (dsSource.Tables[0].Rows.Count > 0)
					{
						// On a failed save, currentRow and currentColumn still hold the cell being
						// left, so the grid is moved back to that unsaved cell.
						if (!flag)
						{
							DataGrid1.CurrentCell = new DataGridCell(currentRow, currentColumn);
							DataGrid1.Refresh();
						}
						currentRow = DataGrid1.CurrentRowIndex;
						currentColumn = DataGrid1.CurrentCell.ColumnNumber;
						// DBNull cells are stored as null, which keeps an empty cell distinct from
						// an empty string.
						if (Information.IsDBNull(RuntimeHelpers.GetObjectValue(DataGrid1[currentRow, currentColumn])))
						{
							currentCellValue = null;
						}
						else
						{
							currentCellValue = Conversions.ToString(DataGrid1[currentRow, currentColumn]);
						}
						try
						{
							// Reading RowState only tests whether a DataRow exists at this index;
							// a grid row with no DataRow behind it throws, and the catch marks the
							// table as empty with editedRow pointing at that row.
							string text = dsSource.Tables[0].Rows[currentRow].RowState.ToString();
							isTableEmpty = false;
						}
						catch (Exception exception)
						{
							ProjectData.SetProjectError(exception);
							isTableEmpty = true;
							editedRow = currentRow;
							ProjectData.ClearProjectError();
						}
					}
					else
					{
						// With no rows, the tracking state is reset to cell 0,0 with no value.
						currentRow = 0;
						currentColumn = 0;
						currentCellValue = null;
						isTableEmpty = true;
						editedRow = currentRow;
					}
				}
				catch (Exception exception2)
				{
					ProjectData.SetProjectError(exception2);
					ProjectData.ClearProjectError();
				}
			}
		}
		/// <summary>
		/// Makes the grid read-only while the current row is selected as a whole row, so it cannot
		/// be typed over, and stores that row for later UnSelect calls.
		/// </summary>
		private void DataGrid1_Click(object sender, EventArgs e)
		{
			if (GlobModl.tableName == null)
			{
				return;
			}
			if (GlobModl.fType > 4 & Operators.CompareString(dsSource.Tables[GlobModl.tableName].Prefix, "Table", false) == 0)
			{
				try
				{
					if (selectedRow != DataGrid1.CurrentRowIndex)
					{
						DataGrid1.UnSelect(selectedRow);
					}
					DataGrid1.ReadOnly = DataGrid1.IsSelected(DataGrid1.CurrentRowIndex);
					selectedRow = DataGrid1.CurrentRowIndex;
				}
				catch (Exception exception)
				{
					ProjectData.SetProjectError(exception);
					ProjectData.ClearProjectError();
				}
			}
		}
		/// <summary>
		/// A left click on a column header toggles that column's sort flag: the same column as last
		/// time flips it, and a different column starts at true (ascending). For example, two
		/// clicks on column 2 give true, then false, and the caption ends "Descending v]".
		/// </summary>
		private void DataGrid1_MouseDown(object sender, MouseEventArgs e)
		{
			try
			{
				if (e.Button == MouseButtons.Left)
				{
					DataGrid dataGrid = (DataGrid)sender;
					DataGrid.HitTestInfo hitTestInfo = dataGrid.HitTest(e.X, e.Y);
					if (hitTestInfo.Type == DataGrid.HitTestType.ColumnHeader)
					{
						DataGrid dataGrid2 = dataGrid;
						arrColumnState[hitTestInfo.Column] = Conversions.ToBoolean(Interaction.IIf(lastColumnIndex == hitTestInfo.Column, !arrColumnState[hitTestInfo.Column], true));
						lastColumnIndex = hitTestInfo.Column;
						dataGrid2.CaptionText = Conversions.ToString(Operators.AddObject(string.Concat(string.Concat(string.Concat(GlobModl.tableName, " - Sorted by "), dsSource.Tables[0].Columns[hitTestInfo.Column].ColumnName), " column ["), RuntimeHelpers.GetObjectValue(Interaction.IIf(arrColumnState[hitTestInfo.Column], "Ascending ^]", "Descending v]"))));
						// Tag "sort" with ReadOnly locks editing, and KeyDown refuses Delete while
						// Tag is not empty.
						dataGrid2.Tag = "sort";
						dataGrid2.ReadOnly = true;
					}
				}
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				Exception ex = exception;
				MessageBox.Show(ex.Message, "Oracle Database Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				ProjectData.ClearProjectError();
			}
		}
		/// <summary>
		/// Deletes the current row after confirmation, but only when Delete is pressed on an
		/// editable, unsorted table that has rows.
		/// </summary>
		private void DataGrid1_KeyDown(object sender, KeyEventArgs e)
		{
			int num;
			if (GlobModl.tableName == null)
			{
				return;
			}
			if (!(GlobModl.fType > 4 & Operators.CompareString(dsSource.Tables[GlobModl.tableName].Prefix, "Table", false) == 0))
			{
				return;
			}
			if (GlobModl.bConsoleAppExprd)
			{
				// Int(7 * Rnd + 1) yields a whole number from 1 to 7, so when bConsoleAppExprd is
				// set about one key press in seven shows frmRegister and the key is not handled.
				num = checked((int)Math.Round((double)Conversion.Int(7f * VBMath.Rnd() + 1f)));
				if (num == 3)
				{
					frmRegister frmR = new frmRegister();
					frmR.curAppName = "XML Converter";
					frmR.frmNumber = "48572";
					frmR.frmHeight = 1024;
					frmR.ShowDialog();
					frmR.Dispose();
					return;
				}
			}
			if (!Conversions.ToBoolean(Operators.AndObject(Operators.AndObject(RuntimeHelpers.GetObjectValue(Interaction.IIf(e.KeyCode == Keys.Delete, true, false)), Operators.CompareObjectEqual(DataGrid1.Tag, "", false)), dsSource.Tables[0].Rows.Count > 0)))
			{
				return;
			}
			if (MessageBox.Show("Would you like to delete this record?", "XML Converter", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) != DialogResult.OK)
			{
				// Cancelling only clears the row highlight and then falls through to unlock the
				// grid.
				DataGrid1.UnSelect(selectedRow);
			}
			else
			{
				DataRow dataRow = dsSource.Tables[0].Rows[DataGrid1.CurrentRowIndex];
				try
				{
					// The row is found by its ROWID column, passed as the positional OleDb
					// parameter "?".
					string sQLstatement_ = string.Concat("DELETE from " + GlobModl.tableName, " where ROWID=?");
					OleDbCommand oleDbCommand = new OleDbCommand(sQLstatement_, ADODataBase);
					oleDbCommand.Parameters.AddWithValue("ROWID", dataRow["ROWID"]);
					oleDbCommand.ExecuteNonQuery();
					oleDbCommand.Cancel();
					// COMMIT is sent as a separate statement on the same connection to make the
					// delete permanent.
					oleDbCommand = new OleDbCommand("COMMIT", ADODataBase);
					oleDbCommand.ExecuteNonQuery();
					oleDbCommand.Cancel();
				}
				catch (Exception exception)
				{
					ProjectData.SetProjectError(exception);
					Exception ex = exception;
					// If the database step fails, the DataSet row is left as it was and the grid
					// is unlocked.
					MessageBox.Show(ex.Message, "Oracle Database Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					DataGrid1.ReadOnly = false;
					DataGrid1.Refresh();
					ProjectData.ClearProjectError();
					return;
				}
				try
				{
					// Delete followed by AcceptChanges drops the row from the table without
					// leaving a pending change behind.
					dataRow.Delete();
					dsSource.Tables[0].AcceptChanges();
					dsSource.AcceptChanges();
					dsSource.GetChanges();
					DataGrid1.SetDataBinding(dsSource, GlobModl.tableName);
					DataGrid1.Refresh();
					// An emptied table resets the tracking state in the same way as
					// CurrentCellChanged does.
					if (dsSource.Tables[GlobModl.tableName].Rows.Count == 0)
					{
						currentRow = 0;
						currentColumn = 0;
						currentCellValue = null;
						isTableEmpty = true;
						editedRow = currentRow;
					}
				}
				catch (Exception exception2)
				{
					ProjectData.SetProjectError(exception2);
					DataGrid1.ReadOnly = false;
					DataGrid1.Refresh();
					ProjectData.ClearProjectError();
					return;
				}
			}
			// Both the cancel path and a successful delete end here and unlock the grid.
			DataGrid1.ReadOnly = false;
			DataGrid1.Refresh();
		}
		/// <summary>
		/// Shows frmNewView and, if it returns a non-empty name, adds the view under a tree group
		/// and opens the script panel for its text.
		/// </summary>
		private void CreateNewView()
		{
			int num = 0;
			int index = 0;
			frmNewView frmNewView = new frmNewView();
			frmNewView.ShowDialog();
			frmNewView.Dispose();
			if (frmNewView.frmReturn)
			{
				if (Operators.CompareString(frmNewView.NewViewName, string.Empty, false) == 0)
				{
					return;
				}
				// A name starting with a digit or underscore gets an "A" prefix, and dbType 0
				// upper-cases it; for example, "1sales" becomes "A1SALES".
				frmNewView.NewViewName = Conversions.ToString(Operators.AddObject(Interaction.IIf(Strings.InStr("0123456789_", Strings.Mid(frmNewView.NewViewName, 1, 1), CompareMethod.Binary) != 0, "A", ""), RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 0, Strings.UCase(frmNewView.NewViewName), frmNewView.NewViewName))));
				foreach (TreeNode treeNode in tvwData.Nodes[0].Nodes)
				{
					// Only the Tables, Views, Synonyms and SQLViews groups are searched, and index
					// and num are both taken from the last of these groups in tree order.
					if (Operators.CompareString(treeNode.Text, "Tables", false) != 0 && Operators.CompareString(treeNode.Text, "Views", false) != 0 && Operators.CompareString(treeNode.Text, "Synonyms", false) != 0 && Operators.CompareString(treeNode.Text, "SQLViews", false) != 0)
					{
						continue;
					}
					index = treeNode.Index;
					num = 0;
					foreach (TreeNode treeNode2 in tvwData.Nodes[0].Nodes[index].Nodes)
					{
						// A case-insensitive match in any of these groups aborts with a message
						// naming the database: dbType 0 gives Oracle, 2 gives MySQL, and any other
						// value gives MS SQL Server.
						if (Operators.CompareString(Strings.UCase(treeNode2.Text), Strings.UCase(frmNewView.NewViewName), false) == 0)
						{
							MessageBox.Show(Conversions.ToString(Operators.AddObject(Operators.AddObject(string.Concat("An object with this Name - '" + frmNewView.NewViewName, "' already exist in your "), RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 0, "Oracle", RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 2, "MySQL", "MS SQL Server"))))), " database")), Conversions.ToString(Operators.AddObject(RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 0, "Oracle", RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 2, "MySQL", "MS SQL Server")))), " Database Error")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
							return;
						}
						if (Operators.CompareString(treeNode.Text, "Views", false) == 0 || Operators.CompareString(treeNode.Text, "SQLViews", false) == 0)
						{
							// View node Tags look like "View3"; Mid from position 5 yields "3", so
							// num becomes 4, one past the last node scanned in that group.
							num = checked(Conversions.ToInteger(Strings.Trim(Strings.Mid(Conversions.ToString(treeNode2.Tag), 5))) + 1);
						}
					}
				}
				// CopyArray resizes arrViewText to num + 1 entries and keeps the existing ones, so
				// slot num exists for the new script.
				GlobModl.arrViewText = (string[])Utils.CopyArray(GlobModl.arrViewText, new string[checked(num + 1)]);
				TreeNode treeNode3 = new TreeNode(frmNewView.NewViewName);
				// The Tag uses the same "View<n>" form that the loop above parses.
				treeNode3.Tag = "View" + Conversions.ToString(num);
				GlobModl.arrViewText[num] = "";
				treeNode3.ImageIndex = 8;
				treeNode3.SelectedImageIndex = 8;
				tvwData.Nodes[0].Nodes[index].Nodes.Add(treeNode3);
				tvwData.Nodes[0].Nodes[index].Expand();
				tvwData.Nodes[0].Nodes[index].LastNode.Checked = true;
				TabControl1.SelectedTab = TabPage2;
				pnlScript.Visible = true;
				btnScript.Visible = true;
				lblScript.Text = "New View - " + frmNewView.NewViewName;
				// lblScript.Tag keeps the arrViewText slot that the script being edited belongs
				// to.
				lblScript.Tag = num;
				// dbType 0 starts with a bare select, dbType 1 with a full create view statement
				// using the quoted name, and any other type leaves the existing script text.
				if (GlobModl.dbType == 0)
				{
					rchScript.Text = "select * from ...";
				}
				else if (GlobModl.dbType == 1)
				{
					rchScript.Text = "create view \"" + frmNewView.NewViewName + "\" AS select * from ...";
				}
				rchScript.Height = checked(pnlScript.Height - 23);
				rchScript.Focus();
			}
		}
	}
}
