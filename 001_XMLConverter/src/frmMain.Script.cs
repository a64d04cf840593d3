/*
 * Runs the SQL text from the script editor against the open database connection and handles both
 * table queries and view edits. When the script label starts with "Table - ", the query result is
 * loaded into a DataSet and shown either in a styled legacy DataGrid or in a DataGridView with a
 * BindingSource and BindingNavigator, depending on GlobModl.MultipleTables. When the label names a
 * view, changed text is executed as DDL, the saved copy in GlobModl.arrViewText is updated, and
 * the view's tree node is selected again. DropObject asks for confirmation twice, issues a DROP
 * statement on a freshly opened connection, and removes the selected node from tvwData. Both
 * methods replace this.ADODataBase with a new connection built from GlobModl.strConn before
 * running commands.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace XMLConverter
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Chooses one of three paths: show the registration dialog when GlobModl.bConsoleAppExprd
        /// is set, validate JSON when fType is 8, or otherwise run the editor's SQL. Errors from
        /// the SQL path go to one catch block at the end, which shows a message and restores the
        /// stored view text.
        /// </summary>
        private void RunScript_Click(object sender, EventArgs e)
        {
            // Holds the matching view node found in the tree search and is reselected after the
            // view DDL runs.
            TreeNode treeNode = null;
            bool flag = GlobModl.bConsoleAppExprd;
            if (flag)
            {
                // While the flag is set, the dialog is shown modally and no script is run; it is
                // disposed right after it closes.
                frmRegister registerForm = new frmRegister();
                registerForm.curAppName = "XML Converter";
                registerForm.frmNumber = "48572";
                registerForm.frmHeight = 1024;
                registerForm.ShowDialog();
                registerForm.Dispose();
                registerForm = null;
            }
            else
            {
                flag = (GlobModl.fType == 8);
                if (flag)
                {
                    // JSON2XML(true) returns an empty string when the JSON parses, and otherwise
                    // returns the error text, which is appended to the error message below.
                    string text = this.JSON2XML(true);
                    flag = (Operators.CompareString(text, "", false) == 0);
                    if (flag)
                    {
                        text = "JSON script is correct!";
                        MessageBox.Show(text, "JSON Validation", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                    else
                    {
                        text = "JSON format error!\n" + text;
                        MessageBox.Show(text, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                }
                else
                {
                    try
                    {
                        // Mid is 1-based, so this compares the first 8 characters of the label
                        // with "Table - "; any other label is handled as a view script.
                        flag = (Operators.CompareString(Strings.Mid(this.lblScript.Text, 1, 8), "Table - ", false) == 0);
                        if (flag)
                        {
                            try
                            {
                                // The old connection may already be closed or disposed, so errors
                                // here are cleared and ignored; a new connection is always built
                                // next.
                                this.ADODataBase.Close();
                                this.ADODataBase.Dispose();
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                ProjectData.ClearProjectError();
                            }
                            this.ADODataBase = new OleDbConnection(GlobModl.strConn);
                            OleDbDataAdapter oleDbDataAdapter = new OleDbDataAdapter();
                            // Maps the adapter's default "Table" result name to
                            // GlobModl.tableName, so the filled DataTable can be looked up by that
                            // name below.
                            oleDbDataAdapter.TableMappings.Add("Table", GlobModl.tableName);
                            this.ADODataBase.Open();
                            OleDbCommand oleDbCommand = new OleDbCommand(this.rchScript.Text, this.ADODataBase);
                            oleDbCommand.CommandType = CommandType.Text;
                            oleDbDataAdapter.SelectCommand = oleDbCommand;
                            this.dsSource = new DataSet(GlobModl.tableName);
                            // Fill opens nothing extra here because the connection is already
                            // open; the query result becomes
                            // this.dsSource.Tables[GlobModl.tableName].
                            oleDbDataAdapter.Fill(this.dsSource);
                            DataGrid dataGrid = this.DataGrid1;
                            this.prgrBar.Visible = true;
                            this.lblPrg.Visible = true;
                            this.ShowProgress(10, "Run SQL script");
                            // MultipleTables selects the legacy DataGrid, which can show related
                            // tables; otherwise the single-table DataGridView with navigator and
                            // filter buttons is used.
                            flag = GlobModl.MultipleTables;
                            if (flag)
                            {
                                dataGrid.SetDataBinding(this.dsSource, GlobModl.tableName);
                                dataGrid.Dock = DockStyle.Fill;
                                // Only one of the two grids is docked to fill, and the options,
                                // print and filter buttons apply only to the DataGridView, so they
                                // are disabled here.
                                this.DataGridView1.Dock = DockStyle.None;
                                this.btnOptions.Enabled = false;
                                this.btnPrint.Enabled = false;
                                this.btnFilter.Enabled = false;
                                dataGrid.BackgroundColor = Color.Lavender;
                                dataGrid.CaptionBackColor = Color.SlateBlue;
                                dataGrid.CaptionForeColor = Color.LemonChiffon;
                                dataGrid.ParentRowsBackColor = Color.Lavender;
                                dataGrid.ParentRowsForeColor = Color.SlateBlue;
                                // File types 0 to 4 get a read-only grid; higher fType values
                                // allow editing and also start the current-cell tracking further
                                // down.
                                dataGrid.ReadOnly = (GlobModl.fType <= 4);
                                this.ShowProgress(90, "Run SQL script");
                                dataGrid.Name = "DataGrid1";
                                dataGrid.CaptionText = GlobModl.tableName;
                                // Resets the per-column state (256 slots) and the last-column
                                // marker so that nothing from a previous table carries over to
                                // this result.
                                Array.Clear(this.arrColumnState, 0, 256);
                                this.lastColumnIndex = -1;
                                this.DataGrid1.TableStyles.Clear();
                                // The CurrencyManager for the bound table supplies the property
                                // descriptors that the text-box column styles below are built
                                // from.
                                CurrencyManager currencyManager = (CurrencyManager)base.BindingContext[this.dsSource.Tables[GlobModl.tableName]];
                                DataGridTableStyle tableStyle = new DataGridTableStyle();
                                // MappingName must equal the DataTable name for the DataGrid to
                                // apply this style to the bound table.
                                tableStyle.MappingName = GlobModl.tableName;
                                tableStyle.BackColor = Color.White;
                                tableStyle.ForeColor = Color.DarkSlateBlue;
                                tableStyle.GridLineColor = Color.MediumSlateBlue;
                                tableStyle.HeaderBackColor = Color.Lavender;
                                tableStyle.HeaderForeColor = Color.MediumSlateBlue;
                                tableStyle.AlternatingBackColor = Color.LightGray;
                                tableStyle.RowHeaderWidth = 10;
                                GridColumnStylesCollection gridColumnStyles = tableStyle.GridColumnStyles;
                                DataTable dataTable = this.dsSource.Tables[GlobModl.tableName];
                                // num is the position of the next column style, so
                                // gridColumnStyles[num] below always addresses the style added in
                                // the same pass.
                                int num = 0;
                                IEnumerator enumerator = dataTable.Columns.GetEnumerator();
                                while (enumerator.MoveNext())
                                {
                                    DataColumn dataColumn = (DataColumn)enumerator.Current;
                                    // For fType 5, the loop stops at the first column named ROWID
                                    // (case-insensitive), so that column and every column after it
                                    // get no style.
                                    flag = (GlobModl.fType == 5 & Operators.CompareString(Strings.UCase(dataColumn.ColumnName), "ROWID", false) == 0);
                                    if (flag)
                                    {
                                        break;
                                    }
                                    // Mid from position 8 drops the 7-character "System." prefix
                                    // of the type name, e.g. "System.String" becomes "String"
                                    // before it is mapped to a column kind.
                                    int num2 = this.XlsColDataType(Strings.Mid(dataColumn.DataType.ToString(), 8));
                                    switch (num2)
                                    {
                                        case 0:
                                            // Result 0 gets a memo column and result 5 a checkbox
                                            // column; every other result gets a plain text-box
                                            // column.
                                            gridColumnStyles.Add(new DataGridMemoColumn(dataColumn.ColumnName));
                                            break;
                                        case 5:
                                            gridColumnStyles.Add(new DataGridBoolColumn());
                                            break;
                                        default:
                                            gridColumnStyles.Add(new DataGridTextBoxColumn(currencyManager.GetItemProperties()[dataColumn.ColumnName]));
                                            break;
                                    }
                                    // Mapping and header are set here for every kind of column,
                                    // because the bool column is created without a column name.
                                    gridColumnStyles[num].MappingName = dataColumn.ColumnName;
                                    gridColumnStyles[num].HeaderText = dataColumn.ColumnName;
                                    // An empty NullText shows DBNull cells as blank.
                                    gridColumnStyles[num].NullText = "";
                                    num = checked(num + 1);
                                }
                                this.DataGrid1.TableStyles.Add(tableStyle);
                                flag = (GlobModl.fType > 4);
                                if (flag)
                                {
                                    // Editable grids start tracking at cell (0,0); on an empty
                                    // table there is no cell to read, so the value is null and the
                                    // table is flagged empty.
                                    this.currentRow = 0;
                                    this.currentColumn = 0;
                                    flag = (this.dsSource.Tables[GlobModl.tableName].Rows.Count == 0);
                                    if (flag)
                                    {
                                        this.currentCellValue = null;
                                        this.isTableEmpty = true;
                                        this.editedRow = this.currentRow;
                                    }
                                    else
                                    {
                                        this.isTableEmpty = false;
                                        // The cell is read through the grid indexer and checked
                                        // for DBNull, so currentCellValue holds either null or the
                                        // cell's string form.
                                        flag = Information.IsDBNull(RuntimeHelpers.GetObjectValue(this.DataGrid1[this.currentRow, this.currentColumn]));
                                        if (flag)
                                        {
                                            this.currentCellValue = null;
                                        }
                                        else
                                        {
                                            this.currentCellValue = Conversions.ToString(this.DataGrid1[this.currentRow, this.currentColumn]);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Unbound first (see tvwData_AfterSelect).
                                this.DataGridView1.DataSource = null;
                                // The BindingSource wraps the result table and is shared by the
                                // navigator and the grid, so moving with the navigator moves the
                                // grid's current row.
                                this.BindingSource1.DataSource = this.dsSource.Tables[GlobModl.tableName];
                                this.BindingNavigator1.BindingSource = this.BindingSource1;
                                this.DataGridView1.DataSource = this.BindingSource1;
                                dataGrid.Dock = DockStyle.None;
                                this.DataGridView1.Dock = DockStyle.Bottom;
                                this.DataGridView1.Visible = true;
                                this.BindingNavigator1.Visible = true;
                                this.btnOptions.Enabled = true;
                                this.btnPrint.Enabled = true;
                                this.btnFilter.Enabled = true;
                                this.lblDGVTitle.Text = GlobModl.tableName;
                                // These columns exist only after DataSource is set, so tooltips
                                // and the header context menu are added here and not before
                                // binding.
                                IEnumerator enumerator2 = this.DataGridView1.Columns.GetEnumerator();
                                while (enumerator2.MoveNext())
                                {
                                    DataGridViewColumn dataGridViewColumn = (DataGridViewColumn)enumerator2.Current;
                                    dataGridViewColumn.ToolTipText = "Left click - Sort\nRight click - Options";
                                    dataGridViewColumn.HeaderCell.ContextMenuStrip = this.menuColumn;
                                }
                            }
                            dataGrid = null;
                            this.ShowProgress(100, "Done");
                            this.prgrBar.Visible = false;
                            this.lblPrg.Visible = false;
                            // Switches to the first tab so the result grid is visible after the
                            // query.
                            this.TabControl1.SelectedTab = this.TabPage1;
                        }
                        else
                        {
                            // A view script runs only when its text differs from the stored copy
                            // at index lblScript.Tag; unchanged text does nothing.
                            flag = (Operators.CompareString(this.rchScript.Text, GlobModl.arrViewText[Conversions.ToInteger(this.lblScript.Tag)], false) != 0);
                            if (flag)
                            {
                                IEnumerator enumerator3 = null;
                                try
                                {
                                    // Looks through the root node's children for the "Views" or
                                    // "SQLViews" group, then for the child whose Tag is "View"
                                    // plus the label's Tag, e.g. Tag 3 matches "View3".
                                    enumerator3 = this.tvwData.Nodes[0].Nodes.GetEnumerator();
                                    while (enumerator3.MoveNext())
                                    {
                                        TreeNode treeNode2 = (TreeNode)enumerator3.Current;
                                        flag = (Operators.CompareString(treeNode2.Text, "Views", false) == 0 | Operators.CompareString(treeNode2.Text, "SQLViews", false) == 0);
                                        if (flag)
                                        {
                                            int index = treeNode2.Index;
                                            IEnumerator enumerator4 = null;
                                            try
                                            {
                                                enumerator4 = this.tvwData.Nodes[0].Nodes[index].Nodes.GetEnumerator();
                                                while (enumerator4.MoveNext())
                                                {
                                                    treeNode = (TreeNode)enumerator4.Current;
                                                    flag = (Operators.ConditionalCompareObjectEqual(treeNode.Tag, "View" + Conversions.ToString(this.lblScript.Tag), false));
                                                    if (flag)
                                                    {
                                                        break;
                                                    }
                                                }
                                            }
                                            finally
                                            {
                                                flag = (enumerator4 is IDisposable);
                                                if (flag)
                                                {
                                                    (enumerator4 as IDisposable).Dispose();
                                                }
                                            }
                                        }
                                    }
                                }
                                finally
                                {
                                    flag = (enumerator3 is IDisposable);
                                    if (flag)
                                    {
                                        (enumerator3 as IDisposable).Dispose();
                                    }
                                }

                                // Type 0 wraps the editor text in "Create or replace View <node
                                // text> as ...", so the editor holds only the SELECT part; types 1
                                // and 2 run the editor text as written.
                                flag = (GlobModl.dbType == 0);
                                string text2;
                                if (flag)
                                {
                                    text2 = "Create or replace View " + treeNode.Text + " as " + this.rchScript.Text;
                                }
                                else
                                {
                                    flag = (GlobModl.dbType == 1);
                                    if (flag)
                                    {
                                        text2 = this.rchScript.Text;
                                    }
                                    else
                                    {
                                        flag = (GlobModl.dbType == 2);
                                        if (flag)
                                        {
                                            text2 = this.rchScript.Text;
                                        }
                                        else
                                        {
                                            text2 = null;
                                        }
                                    }
                                }
                                // Reconnects from scratch; if Open fails the error is cleared
                                // here, and ExecuteNonQuery below then throws into the outer
                                // catch.
                                try
                                {
                                    this.ADODataBase.Close();
                                    this.ADODataBase.Dispose();
                                }
                                catch (Exception ex)
                                {
                                    ProjectData.SetProjectError(ex);
                                    ProjectData.ClearProjectError();
                                }
                                try
                                {
                                    this.ADODataBase = new OleDbConnection(GlobModl.strConn);
                                    this.ADODataBase.Open();
                                }
                                catch (Exception ex)
                                {
                                    ProjectData.SetProjectError(ex);
                                    ProjectData.ClearProjectError();
                                }
                                OleDbCommand oleDbCommand2 = new OleDbCommand(text2, this.ADODataBase);
                                oleDbCommand2.ExecuteNonQuery();
                                // Cancel runs inside its own try; the command is disposed only
                                // when Cancel throws.
                                try
                                {
                                    oleDbCommand2.Cancel();
                                }
                                catch (Exception ex)
                                {
                                    ProjectData.SetProjectError(ex);
                                    oleDbCommand2.Dispose();
                                    ProjectData.ClearProjectError();
                                }
                                // For database type 0, a separate COMMIT is sent on the same
                                // connection after the DDL.
                                flag = (GlobModl.dbType == 0);
                                if (flag)
                                {
                                    oleDbCommand2 = new OleDbCommand("COMMIT", this.ADODataBase);
                                    oleDbCommand2.ExecuteNonQuery();
                                    oleDbCommand2.Cancel();
                                }
                                oleDbCommand2 = null;
                                // The stored text is updated only after the DDL has run; if it
                                // throws, the catch block puts the previous stored text back into
                                // the editor.
                                GlobModl.arrViewText[Conversions.ToInteger(this.lblScript.Tag)] = this.rchScript.Text;
                                // Selects a different root child first (index 3 for type 0, else
                                // 2), so setting the view node next is a real selection change,
                                // and the tree's selection events run again for that node.
                                this.tvwData.SelectedNode = (TreeNode)NewLateBinding.LateGet(this.tvwData.Nodes[0].Nodes, null, "Item", new object[]
                                    {
                                        RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 0, 3, 2))
                                    }, null, null, null);
                                this.tvwData.SelectedNode = treeNode;
                                flag = (GlobModl.dbType == 1);
                                if (flag)
                                {
                                    // For type 1, a script starting with "CREATE VIEW " (12
                                    // characters) is rewritten from character 13 on, e.g. "CREATE
                                    // VIEW v AS SELECT 1" becomes "ALTER VIEW v AS SELECT 1", so
                                    // running it again alters the existing view.
                                    flag = (Operators.CompareString(Strings.UCase(Strings.Mid(this.rchScript.Text, 1, 12)), "CREATE VIEW ", false) == 0);
                                    if (flag)
                                    {
                                        GlobModl.arrViewText[Conversions.ToInteger(this.lblScript.Tag)] = "ALTER VIEW " + Strings.Mid(GlobModl.arrViewText[Conversions.ToInteger(this.lblScript.Tag)], 13);
                                        this.rchScript.Text = "ALTER VIEW " + Strings.Mid(this.rchScript.Text, 13);
                                        this.rchScript.Refresh();
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        // For database type 2, a dialog appears only when the error message
                        // contains "40E37" or "40E14"; other type 2 errors close without a
                        // message.
                        flag = (GlobModl.dbType == 2);
                        if (flag)
                        {
                            flag = (Strings.InStr(ex.Message, "40E37", CompareMethod.Binary) > 0);
                            if (flag)
                            {
                                MessageBox.Show("Datatypes such as TEXT and BLOB are not supported using this version\nor earlier versions of the OLEDB connection provider for MySQL", "MySQL Database Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            }
                            else
                            {
                                flag = (Strings.InStr(ex.Message, "40E14", CompareMethod.Binary) > 0);
                                if (flag)
                                {
                                    MessageBox.Show("You have an error in SELECT statement for your MySQL database query", "MySQL Database Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                }
                            }
                        }
                        else
                        {
                            // For the other types, the raw error text is shown with a title built
                            // from dbType: 0 gives "Oracle", 2 gives "MySQL", and any other value
                            // gives "MS SQL Server".
                            MessageBox.Show(ex.Message, Conversions.ToString(Operators.AddObject(RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 0, "Oracle", RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 2, "MySQL", "MS SQL Server")))), " Database Error")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        }
                        // When a view script failed, the editor is reset to the last text that ran
                        // successfully, which is kept in GlobModl.arrViewText.
                        flag = (Operators.CompareString(Strings.Mid(this.lblScript.Text, 1, 7), "View - ", false) == 0);
                        if (flag)
                        {
                            this.rchScript.Text = GlobModl.arrViewText[Conversions.ToInteger(this.lblScript.Tag)];
                        }
                        this.rchScript.Refresh();
                        ProjectData.ClearProjectError();
                    }
                }
            }
        }

        /// <summary>
        /// Drops the table (objectType 0) or view (objectType 1) named by the selected tree node
        /// after two confirmations, then removes that node. Any other objectType leaves tableName
        /// null in the messages and SQL.
        /// </summary>
        private void DropObject(int objectType = 0)
        {
            string text = null;
            string tableName = null;
            int index = objectType;
            switch (index)
            {
                case 0:
                    tableName = "Table";
                    break;
                case 1:
                    tableName = "View";
                    break;
            }
            try
            {
                // With no selected node this throws; the error is cleared and text stays null.
                text = this.tvwData.SelectedNode.Text;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            try
            {
                // CompareString treats null as an empty string, so a missing selection or an empty
                // node text skips the whole drop.
                bool flag = Operators.CompareString(text, "", false) != 0;
                if (flag)
                {
                    int num = (int)MessageBox.Show(string.Concat(new string[]
                        {
                            "Are you sure you want to delete the ",
                            text,
                            " ",
                            tableName,
                            " permanently?"
                        }), Conversions.ToString(Operators.AddObject(Operators.AddObject(Operators.AddObject("Delete ", Interaction.IIf(GlobModl.dbType == 0, "Oracle", RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 2, "MySQL", "MS SQL Server")))), " "), tableName)), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                    // DialogResult.Yes has the value 6, so num - 2 == 4 means Yes; No and Cancel
                    // both end the method here.
                    index = num - 2;
                    if (index == 4)
                    {
                        flag = (MessageBox.Show(string.Concat(new string[]
                        {
                            "The ",
                            text,
                            " ",
                            tableName,
                            " will be dropped permanently!"
                        }), Conversions.ToString(Operators.AddObject(Operators.AddObject(Operators.AddObject("Delete ", Interaction.IIf(GlobModl.dbType == 0, "Oracle", RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 2, "MySQL", "MS SQL Server")))), " "), tableName)), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) == DialogResult.Yes);
                        if (flag)
                        {
                            // Tables are always dropped in the database; views are dropped only
                            // for dbType 0 or 1, and for other types only the tree node is
                            // removed.
                            bool canDrop = GlobModl.dbType < 2 & objectType == 1 || objectType == 0;
                            if (canDrop)
                            {
                                // The statement is "Drop <Table|View> <node text>", e.g. "Drop
                                // View SalesView"; the node text is used as written.
                                string text2 = "Drop " + tableName + " " + text;
                                try
                                {
                                    // Same reconnect pattern as RunScript_Click: close errors are
                                    // ignored, and an Open failure makes ExecuteNonQuery throw
                                    // into the outer catch.
                                    this.ADODataBase.Close();
                                    this.ADODataBase.Dispose();
                                }
                                catch (Exception ex)
                                {
                                    ProjectData.SetProjectError(ex);
                                    ProjectData.ClearProjectError();
                                }
                                try
                                {
                                    this.ADODataBase = new OleDbConnection(GlobModl.strConn);
                                    this.ADODataBase.Open();
                                }
                                catch (Exception ex)
                                {
                                    ProjectData.SetProjectError(ex);
                                    ProjectData.ClearProjectError();
                                }
                                OleDbCommand oleDbCommand = new OleDbCommand(text2, this.ADODataBase);
                                oleDbCommand.ExecuteNonQuery();
                                try
                                {
                                    oleDbCommand.Cancel();
                                }
                                catch (Exception ex)
                                {
                                    ProjectData.SetProjectError(ex);
                                    oleDbCommand.Dispose();
                                    ProjectData.ClearProjectError();
                                }
                                oleDbCommand = null;
                            }
                            // Runs only when no exception was thrown, so a failed DROP leaves the
                            // node in the tree and shows the database error instead.
                            this.tvwData.SelectedNode.Remove();
                            this.tvwData.Refresh();
                            MessageBox.Show("The " + text + " has been dropped", Conversions.ToString(Operators.AddObject(Operators.AddObject("Delete ", Interaction.IIf(GlobModl.dbType == 0, "Oracle", RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 2, "MySQL", "MS SQL Server")))), " View")), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                // Any failure in the confirmation or drop path ends here, and the exception text
                // is shown under the same dbType-based database title as in RunScript_Click.
                MessageBox.Show(ex.Message, Conversions.ToString(Operators.AddObject(Interaction.IIf(GlobModl.dbType == 0, "Oracle", RuntimeHelpers.GetObjectValue(Interaction.IIf(GlobModl.dbType == 2, "MySQL", "MS SQL Server"))), " Database Error")), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                ProjectData.ClearProjectError();
            }
        }
    }
}
