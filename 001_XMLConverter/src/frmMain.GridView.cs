/*
 * These main-form handlers drive the data grid: filtering, hiding, moving and freezing columns,
 * and switching to a distinct-values view. The two filter handlers read the user's choices back
 * from frmFilter and build a DataTable.Select expression from them. They copy the matching rows
 * into an empty clone of the current grid table, then bind that clone as the grid's new read-only
 * source. DataGridView1_DataTable produces the table the filters and the distinct view start from.
 * The column menu items act on clickedColumn, which DataGridView1_CellClick sets, so a cell must
 * be clicked before a menu item acts. The "\n[Unique]" header suffix is stripped before any header
 * text is used as a table column name.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace XMLConverter
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Opens frmFilter over the grid's current table and applies the result as a new grid
        /// source. Errors anywhere are swallowed by the outer catch, so the grid simply stays as it
        /// was. For example, if DataGridView1_DataTable returns null, the Clone call throws and the
        /// handler ends with no visible effect.
        /// </summary>
        private void btnFilter_Click(object sender, System.EventArgs e)
        {
            try
            {
                var frmFilter = new frmFilter();
                var withBlock = frmFilter;
                withBlock.Title = GlobModl.tableName;
                // The dialog is made at least as wide as this form: with this form 900 wide and
                // the dialog 600, it gets 900.
                withBlock.Width = Conversions.ToInteger(Interaction.IIf(Width < withBlock.Width, withBlock.Width, Width));
                withBlock.tableName = GlobModl.tableName;
                withBlock.bBtrDGV = true;
                // tmpTable ends up with the schema of the grid table and no rows; the rows kept by
                // the filter are copied into it below.
                DataTable tmpTable = new DataTable();
                DataTable tblFrom = DataGridView1_DataTable();
                tmpTable = tblFrom.Clone();
                withBlock.tblGrid = tblFrom;
                // ShowDialog blocks, so tbl, tblXtra, Filtered and strCondition are read only
                // after the user closes the dialog.
                withBlock.ShowDialog();
                if (withBlock.Filtered)
                {
                    string strCond, cnv_str;
                    DateTime dayTime;
                    strCond = "";
                    // Row 0 of tbl holds one plain value per column. Each non-empty, non-hidden
                    // value becomes a "Column = value" term, and the terms are joined with " and
                    // ".
                    foreach (DataColumn col in withBlock.tbl.Columns)
                    {
                        if (col.ColumnMapping != MappingType.Hidden)
                        {
                            if (Operators.CompareString(withBlock.tbl.Rows[0][col].ToString(), "", false) != 0)
                            {
                                cnv_str = col.ColumnName + " = ";
                                // Mid from position 8 drops the leading "System." of the runtime
                                // type name, so "System.String" becomes "String" before
                                // ColumnDataType maps it to a code. Codes below 2 are quoted as
                                // text, 2 is written as a date literal, and 3 or above 5 is
                                // appended unquoted.
                                int type3 = ColumnDataType(Strings.Mid(withBlock.tbl.Rows[0][col].GetType().ToString(), 8));
                                if (type3 < 2)
                                {
                                    // Single quotes inside the value are doubled so they cannot
                                    // close the quoted literal early.
                                    cnv_str = cnv_str + "'" + Strings.Replace(Conversions.ToString(withBlock.tbl.Rows[0][col]), "'", "''", 1, -1, CompareMethod.Binary) + "'";
                                }
                                else if (type3 == 2)
                                {
                                    dayTime = Microsoft.VisualBasic.CompilerServices.Conversions.ToDate(withBlock.tbl.Rows[0][col]);
                                    // The date is written as #month/day/year# whatever the current
                                    // culture is. For example, 5 March 2021 becomes #3/5/2021#, a
                                    // date literal DataTable expressions accept.
                                    cnv_str = cnv_str + "#" + dayTime.Month + "/" + dayTime.Day + "/" + dayTime.Year + "#";
                                }
                                else if (type3 == 3)
                                {
                                    cnv_str = cnv_str + withBlock.tbl.Rows[0][col].ToString();
                                }
                                else if (type3 > 5)
                                {
                                    cnv_str = cnv_str + withBlock.tbl.Rows[0][col].ToString();
                                }
                                // Every term is followed by " and ", which is 5 characters, so the
                                // trailing one is removed after the loop.
                                strCond += cnv_str + " and ";
                            }
                        }
                    }
                    if (Operators.CompareString(strCond, "", false) != 0)
                    {
                        // Example: "A = 'x' and B = 3 and " becomes "A = 'x' and B = 3".
                        strCond = Strings.Mid(strCond, 1, Strings.Len(strCond) - 5);
                    }
                    string extraCond = "";
                    // Row 0 of tblXtra holds the advanced conditions, one encoded string per
                    // column. They are collected separately and appended after the plain equality
                    // terms.
                    foreach (DataColumn col in withBlock.tblXtra.Columns)
                    {
                        if (col.ColumnMapping != MappingType.Hidden)
                        {
                            if (Operators.CompareString(withBlock.tblXtra.Rows[0][col].ToString(), "", false) != 0)
                            {
                                string cnv_str2;
                                // A value starting with "# " holds an operator and an operand
                                // joined by "^|^". Single quotes are doubled before the operand is
                                // put between quotes. For example, "# =^|^abc" gives Col='abc'.
                                if (Operators.CompareString(withBlock.tblXtra.Rows[0][col].ToString().Substring(0, 2), "# ", false) == 0)
                                {
                                    // Quotes are doubled in the whole remainder, operator
                                    // included, before it is split at the first "^|^".
                                    string advFromTo = Strings.Replace(
                                        withBlock.tblXtra.Rows[0][col].ToString().Substring(2), "'", "''",
                                        1, -1, CompareMethod.Binary);
                                    cnv_str2 = col.ColumnName;

                                    // InStr is 1-based, so for "=^|^abc" it returns 2. The
                                    // operator is then Mid(…, 1, 1) = "=", and the operand starts
                                    // at position 2 + 3 = 5.
                                    string operatorPart = Strings.Mid(advFromTo, 1,
                                        Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) - 1);
                                    if (Operators.CompareString(operatorPart, "=", false) == 0)
                                    {
                                        cnv_str2 = cnv_str2 + "='" + Strings.Mid(advFromTo,
                                            Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) + 3) + "'";
                                    }
                                    else if (Operators.CompareString(operatorPart, Resource.STR0077, false) == 0)
                                    {
                                        // The three resource-string operators map to LIKE patterns
                                        // with % after, before, or on both sides of the operand.
                                        // An operator matching none of the four branches leaves
                                        // only the bare column name in the term.
                                        cnv_str2 = cnv_str2 + " like '" + Strings.Mid(advFromTo,
                                            Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) + 3) + "%'";
                                    }
                                    else if (Operators.CompareString(operatorPart, Resource.STR0078, false) == 0)
                                    {
                                        cnv_str2 = cnv_str2 + " like '%" + Strings.Mid(advFromTo,
                                            Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) + 3) + "'";
                                    }
                                    else if (Operators.CompareString(operatorPart, Resource.STR0079, false) == 0)
                                    {
                                        cnv_str2 = cnv_str2 + " like '%" + Strings.Mid(advFromTo,
                                            Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) + 3) + "%'";
                                    }
                                }
                                else
                                {
                                    // Values without the "# " prefix already carry their
                                    // operators. "^|^" becomes a space, and each "^and^" repeats
                                    // the column name. For example, ">^|^5^and^<^|^9" on column
                                    // Qty becomes "Qty> 5 and Qty < 9".
                                    cnv_str2 = col.ColumnName + Strings.Replace(Strings.Replace(
                                        withBlock.tblXtra.Rows[0][col].ToString(),
                                        "^|^",
                                        " ", 1, -1, CompareMethod.Binary),
                                        "^and^", " and " + col.ColumnName + " ",
                                        1, -1, CompareMethod.Binary);
                                }
                                extraCond += cnv_str2 + " and ";
                            }
                        }
                    }
                    if (Operators.CompareString(extraCond, "", false) != 0)
                    {
                        // The advanced terms are joined to the plain ones with " and " only when
                        // plain terms exist. If neither loop produced anything, strCond stays
                        // empty.
                        strCond = Conversions.ToString(Operators.AddObject(
                            Interaction.IIf(Operators.CompareString(strCond, "", false) == 0, "", strCond + " and "),
                            Strings.Mid(extraCond, 1, Strings.Len(extraCond) - 5)));
                    }

                    // An empty filter string makes DataTable.Select return all rows, so a filter
                    // with no conditions shows the whole table again.
                    DataRow[] myRow = tblFrom.Select(strCond);
                    int i, j, k;
                    int UB = myRow.Length - 1;
                    k = 0;
                    for (i = k; i <= UB; i++)
                    {
                        DataRow NewDGVRow = tmpTable.NewRow();
                        // Values are copied by column index. This works because tmpTable was
                        // cloned from tblFrom and so has the same column order.
                        for (j = 0; j <= tmpTable.Columns.Count - 1; j++)
                        {
                            if (Information.IsDBNull(myRow[i][j]))
                            {
                                NewDGVRow[j] = DBNull.Value;
                            }
                            else
                            {
                                NewDGVRow[j] = myRow[i][j];
                            }
                        }
                        tmpTable.Rows.Add(NewDGVRow);
                    }
                    // AcceptChanges marks the copied rows as unchanged, so the new grid source
                    // starts with no pending row states.
                    tmpTable.AcceptChanges();
                    DataGridView dgv1 = DataGridView1;
                    dgv1.DataSource = tmpTable;
                    ToolStripLabel ssLab = lblDGVTitle;
                    // The resource separator and the dialog's own description of the condition are
                    // appended to the existing title, so the title grows each time a filter is
                    // applied.
                    ssLab.Text = ssLab.Text + Resource.STR0277 + frmFilter.strCondition;
                    dgv1.ReadOnly = true;
                    dgv1.Refresh();
                    dgv1 = null;
                    // The filter button stays disabled after a filter is applied, so a second
                    // filter cannot be started from this button.
                    btnFilter.Enabled = false;
                }
                frmFilter = null;
            }
            catch (Exception ex)
            {
                // Setting and then clearing the project error leaves no error recorded, so the
                // exception is simply dropped.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Returns the grid's table with the grid's column layout applied, or null if no table can
        /// be reached. When no column is hidden, moved or sorted, the live source table itself is
        /// returned. Otherwise a new table is returned, so callers must not assume the result is
        /// either a copy or the original.
        /// </summary>
        public DataTable DataGridView1_DataTable()
        {
            var getDataGridView = new DataTable();
            try
            {
                try
                {
                    // The cast throws when the DataSource is not a DataTable, for example a
                    // BindingSource, and the code then falls back to the binding context. A null
                    // DataSource casts to null without throwing and fails later at Copy, which
                    // makes the outer catch return null.
                    getDataGridView = (DataTable)DataGridView1.DataSource;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    try
                    {
                        // The table is taken from the CurrencyManager of dsSource's table named by
                        // GlobModl.tableName, using the grid's DataMember. Its list is expected to
                        // be a DataView, whose underlying Table is used.
                        var getBindingCol = (CurrencyManager)BindingContext[dsSource.Tables[GlobModl.tableName], DataGridView1.DataMember];
                        getDataGridView = ((DataView)getBindingCol.List).Table;
                    }
                    catch (Exception exbC)
                    {
                        ProjectData.SetProjectError(exbC);
                        ProjectData.ClearProjectError();
                        // When neither the direct cast nor the binding-context lookup works, the
                        // method returns null. Callers then fail on their first use of the result.
                        return null;
                    }

                    ProjectData.ClearProjectError();
                }


                // Column hiding and reordering are done on tbl2, a full copy of the table, so the
                // source table's schema is left alone.
                var tbl2 = new DataTable();
                tbl2 = getDataGridView.Copy();
                {
                    var withBlock5 = DataGridView1;
                    bool hasChanges5 = false;
                    int i;
                    int UB5 = withBlock5.Columns.Count - 1;
                    int key5 = 0;
                    for (i = key5; i <= UB5; i++)
                    {
                        // Grid header text is used as the table column name once any "\n[Unique]"
                        // marker is removed. A header that differs from the column name makes the
                        // later lookups fail.
                        string colName5 = Strings.Replace(withBlock5.Columns[i].HeaderText, "\n[Unique]", "", 1, -1, CompareMethod.Binary);
                        if (!withBlock5.Columns[i].Visible)
                        {
                            // A hidden grid column stays in the copy but is marked
                            // MappingType.Hidden. The filter code skips such columns when it
                            // builds conditions.
                            tbl2.Columns[colName5].ColumnMapping = MappingType.Hidden;
                            hasChanges5 = true;
                        }
                        else
                        {
                            try
                            {
                                // A visible column is moved to its on-screen DisplayIndex in the
                                // copy. If the name is not found, the NullReferenceException is
                                // caught and that column keeps its place.
                                if (tbl2.Columns[colName5].Ordinal != withBlock5.Columns[i].DisplayIndex)
                                {
                                    tbl2.Columns[colName5].SetOrdinal(withBlock5.Columns[i].DisplayIndex);
                                    hasChanges5 = true;
                                }
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                ProjectData.ClearProjectError();
                            }

                            try
                            {
                                if (withBlock5.SortedColumn != null)
                                {
                                    // The grid's sorted column is compared by Name against the
                                    // header-derived name. A match with an active sort order
                                    // records "[name] asc" or "[name] desc".
                                    if (Operators.CompareString(withBlock5.SortedColumn.Name, colName5, false) == 0 &
                                        withBlock5.SortOrder != SortOrder.None)
                                    {
                                        // The sort is written to the source table's DefaultView,
                                        // not to the copy, so it stays on that view after this
                                        // method returns.
                                        getDataGridView.DefaultView.Sort =
                                            Conversions.ToString(Operators.AddObject("[" + colName5 + "] ",
                                                Interaction.IIf(withBlock5.SortOrder == SortOrder.Ascending, "asc", "desc")));
                                        hasChanges5 = true;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                ProjectData.ClearProjectError();
                            }
                        }
                    }

                    // Without any change, the original table is returned unchanged, with no copy.
                    if (hasChanges5)
                    {
                        if (Operators.CompareString(getDataGridView.DefaultView.Sort, string.Empty, false) == 0)
                        {
                            // With an empty sort, the copy is returned as is, with its reordered
                            // ordinals and hidden mappings.
                            getDataGridView = tbl2;
                        }
                        else
                        {
                            try
                            {
                                // Select with an empty filter returns every row, ordered by the
                                // sort string, and the rows are copied in that order into a fresh
                                // clone of tbl2. If Select throws, getDataGridView still refers to
                                // the source table, which is then returned.
                                var aRow2 = tbl2.Select("", getDataGridView.DefaultView.Sort);
                                getDataGridView = new DataTable();
                                getDataGridView = tbl2.Clone();
                                int k2, j2;
                                int UBj = aRow2.Length - 1;
                                int keyj = 0;
                                for (k2 = keyj; k2 <= UBj; k2++)
                                {
                                    DataRow NewDGVRow = getDataGridView.NewRow();
                                    // Copying by index is valid because getDataGridView was just
                                    // cloned from tbl2, whose rows aRow2 came from.
                                    for (j2 = 0; j2 <= getDataGridView.Columns.Count - 1; j2++)
                                    {
                                        if (Information.IsDBNull(aRow2[k2][j2]))
                                        {
                                            NewDGVRow[j2] = DBNull.Value;
                                        }
                                        else
                                        {
                                            NewDGVRow[j2] = aRow2[k2][j2];
                                        }
                                    }

                                    getDataGridView.Rows.Add(NewDGVRow);
                                }

                                getDataGridView.AcceptChanges();
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                ProjectData.ClearProjectError();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
                // Any other failure, such as a null table reaching Copy, makes the method return
                // null instead of throwing.
                return null;
            }

            return getDataGridView;
        }

        /// <summary>
        /// When GlobModl.bConsoleAppExprd is set, a frmRegister dialog is shown with fixed settings
        /// and disposed after it closes, and the column is not hidden. Otherwise the column last
        /// clicked is hidden.
        /// </summary>
        private void setInvisibleMenu_Click(object sender, EventArgs e)
        {
            if (GlobModl.bConsoleAppExprd)
            {
                var frmRegister = new frmRegister();
                var withBlock3 = frmRegister;
                withBlock3.curAppName = "XML Converter";
                withBlock3.frmNumber = "48572";
                withBlock3.frmHeight = 1024;
                withBlock3.ShowDialog();
                withBlock3.Dispose();
                withBlock3 = null;
            }
            else
            {
                try
                {
                    // clickedColumn holds the column index of the last clicked cell. The hidden column
                    // is also moved to the first display position.
                    DataGridView1.Columns[clickedColumn].Visible = false;
                    // clickedColumn is -1 after a click on a row header, and an index out of range
                    // throws. The catch then ignores the click, and the same holds in the other
                    // menu handlers.
                    DataGridView1.Columns[clickedColumn].DisplayIndex = 0;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// Asks SetDisplayIndex to place the clicked column one display position further right. The
        /// checked addition throws on overflow, and every exception, including one from
        /// SetDisplayIndex, is swallowed.
        /// </summary>
        private void moveRightMenu_Click(object sender, EventArgs e)
        {
            try
            {
                SetDisplayIndex(DataGridView1.Columns[clickedColumn],
                    checked(DataGridView1.Columns[clickedColumn].DisplayIndex + 1));
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Asks SetDisplayIndex for one display position further left. From the first position this
        /// passes -1, and the outcome depends on SetDisplayIndex and the catch below.
        /// </summary>
        private void moveLeftMenu_Click(object sender, EventArgs e)
        {
            try
            {
                SetDisplayIndex(DataGridView1.Columns[clickedColumn],
                    checked(DataGridView1.Columns[clickedColumn].DisplayIndex - 1));
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Toggles Frozen on the clicked column and changes header fonts to show the frozen block.
        /// The frozen block's headers are italic and the rest are regular. As in
        /// setInvisibleMenu_Click, the GlobModl.bConsoleAppExprd flag shows frmRegister instead.
        /// </summary>
        private void fixSelectColumn_Click(object sender, EventArgs e)
        {
            if (GlobModl.bConsoleAppExprd)
            {
                var frmRegister = new frmRegister();
                var withBlock4 = frmRegister;
                withBlock4.curAppName = "XML Converter";
                withBlock4.frmNumber = "48572";
                withBlock4.frmHeight = 1024;
                withBlock4.ShowDialog();
                withBlock4.Dispose();
                withBlock4 = null;
            }
            else
            {
                try
                {
                    if (DataGridView1.Columns[clickedColumn].Frozen)
                    {
                        int i;
                        int UB;
                        DataGridView1.Columns[clickedColumn].Frozen = false;
                        // The size comes from GlobModl.GridFontSize through Conversions.ToInteger,
                        // so a fractional size is rounded to a whole number. A new Font is created
                        // on every click.
                        var selFont =
                            new Font(GlobModl.GridFont, (float)Conversions.ToInteger(GlobModl.GridFontSize),
                                XMLTrVw.FontValue("Regular"));
                        DataGridView1.Columns[clickedColumn].HeaderCell.Style.Font = selFont;
                        // Unfreezing a DataGridView column also unfreezes the columns after it, so
                        // headers from clickedColumn to the last index go back to regular. For
                        // example, with 5 columns and clickedColumn 2, columns 2, 3 and 4 are
                        // reset. The loop uses collection index, not DisplayIndex.
                        if (clickedColumn < checked(DataGridView1.Columns.Count - 1))
                        {
                            UB = checked(DataGridView1.Columns.Count - 1);
                            int key4 = checked(clickedColumn + 1);
                            for (i = key4; i <= UB; i++)
                                DataGridView1.Columns[i].HeaderCell.Style.Font = selFont;
                        }
                    }
                    else
                    {
                        int i;
                        int UB;
                        DataGridView1.Columns[clickedColumn].Frozen = true;
                        var selFont =
                            new Font(GlobModl.GridFont, (float)Conversions.ToInteger(GlobModl.GridFontSize),
                                XMLTrVw.FontValue("Italic"));
                        DataGridView1.Columns[clickedColumn].HeaderCell.Style.Font = selFont;
                        // Freezing a column also freezes the columns before it, so headers from
                        // index 0 up to clickedColumn turn italic. For example, clickedColumn 2
                        // gives italic headers on columns 0, 1 and 2.
                        if (clickedColumn > 0)
                        {
                            int key2 = 0;
                            UB = checked(clickedColumn - 1);
                            for (i = key2; i <= UB; i++)
                                DataGridView1.Columns[i].HeaderCell.Style.Font = selFont;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// Switches the grid between the distinct-values view of the clicked column and the full
        /// table. The "\n[Unique]" header marker records which view is shown. As in the other menu
        /// handlers, the GlobModl.bConsoleAppExprd flag shows frmRegister instead.
        /// </summary>
        private void distinctCountMenu_Click(object sender, EventArgs e)
        {
            if (GlobModl.bConsoleAppExprd)
            {
                var frmRegister = new frmRegister();
                var withBlock6 = frmRegister;
                withBlock6.curAppName = "XML Converter";
                withBlock6.frmNumber = "48572";
                withBlock6.frmHeight = 1024;
                withBlock6.ShowDialog();
                withBlock6.Dispose();
                withBlock6 = null;
            }
            else
            {
                try
                {
                    // A marker in the header means the distinct view is active, so the marker is
                    // removed and the full BindingSource is restored.
                    if (Strings.InStr(DataGridView1.Columns[clickedColumn].HeaderText, "\n[Unique]",
                            CompareMethod.Binary) > 0)
                    {
                        DataGridView1.Columns[clickedColumn].HeaderText = Strings.Replace(
                            DataGridView1.Columns[clickedColumn].HeaderText, "\n[Unique]", "", 1, -1,
                            CompareMethod.Binary);
                        DataGridView1.DataSource = BindingSource1; // the full table, as picking it in the tree binds it
                    }
                    else
                    {
                        // The name is kept because setting DataSource rebuilds the grid's
                        // columns (without the hidden ones). The marker goes on the column of
                        // that name after rebinding.
                        string gridCurrentIndex = DataGridView1.Columns[clickedColumn].Name;
                        var distFilter = new DataTableDistinct();
                        var distTable = new DataTable();
                        // The header text passed here has no marker, because this branch runs only
                        // when the marker is absent. The source is the grid table from
                        // DataGridView1_DataTable, with hidden columns and display order applied.
                        distTable = distFilter.SelectDistinct(this.DataGridView1_DataTable(),
                            DataGridView1.Columns[clickedColumn].HeaderText, true, "");
                        distTable.TableName = GlobModl.tableName;
                        // The distinct table takes GlobModl.tableName, so it is named like the
                        // full table when it becomes the grid source.
                        DataGridView1.DataSource = distTable;
                        {
                            // The column is found again by the saved Name, because rebinding
                            // replaced the column objects and clickedColumn may now point
                            // elsewhere.
                            DataGridViewColumn withBlock8 = DataGridView1.Columns[gridCurrentIndex];
                            withBlock8.HeaderText = withBlock8.HeaderText + "\n[Unique]";
                        }
                        DataGridView1.ReadOnly = true;
                    }
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// Works like btnFilter_Click, but preselects the clicked column in frmFilter through
        /// ColumnName, names the result table GlobModl.tableName, and compares the operators with
        /// fixed English words instead of resource strings.
        /// </summary>
        private void uniqueFilterMenu_Click(object sender, EventArgs e)
        {
            try
            {
                var frmFilter = new frmFilter();
                var withBlock = frmFilter;
                withBlock.Title = GlobModl.tableName;
                withBlock.Width = Conversions.ToInteger(Interaction.IIf(Width < withBlock.Width, withBlock.Width, Width));
                withBlock.tableName = GlobModl.tableName;
                withBlock.bBtrDGV = true;
                DataTable tmpTable = new DataTable();
                DataTable tblFrom = this.DataGridView1_DataTable();
                tmpTable = tblFrom.Clone();
                tmpTable.TableName = GlobModl.tableName;
                withBlock.tblGrid = tblFrom;
                // The marker is removed so frmFilter receives the plain column name even when the
                // distinct view is shown.
                withBlock.ColumnName =
                    Strings.Replace(DataGridView1.Columns[clickedColumn].HeaderText,
                        "\n[Unique]", "",
                        1, -1, CompareMethod.Binary);
                withBlock.ShowDialog();
                // The condition building from here on matches btnFilter_Click step for step: tbl
                // gives equality terms, tblXtra gives advanced terms, and trailing " and "
                // separators are trimmed.
                if (withBlock.Filtered)
                {
                    string strCond, cnv_str;
                    DateTime dayTime;
                    strCond = "";
                    foreach (DataColumn col in withBlock.tbl.Columns)
                    {
                        if (col.ColumnMapping != MappingType.Hidden)
                        {
                            if (Operators.CompareString(withBlock.tbl.Rows[0][col].ToString(), "", false) != 0)
                            {
                                cnv_str = col.ColumnName + " = ";
                                int type3 = ColumnDataType(Strings.Mid(withBlock.tbl.Rows[0][col].GetType().ToString(), 8));
                                if (type3 < 2)
                                {
                                    cnv_str = cnv_str + "'" + Strings.Replace(Conversions.ToString(withBlock.tbl.Rows[0][col]), "'", "''", 1, -1, CompareMethod.Binary) + "'";
                                }
                                else if (type3 == 2)
                                {
                                    dayTime = Microsoft.VisualBasic.CompilerServices.Conversions.ToDate(withBlock.tbl.Rows[0][col]);
                                    cnv_str = cnv_str + "#" + dayTime.Month + "/" + dayTime.Day + "/" + dayTime.Year + "#";
                                }
                                else if (type3 == 3)
                                {
                                    cnv_str = cnv_str + withBlock.tbl.Rows[0][col].ToString();
                                }
                                else if (type3 > 5)
                                {
                                    cnv_str = cnv_str + withBlock.tbl.Rows[0][col].ToString();
                                }
                                strCond += cnv_str + " and ";
                            }
                        }
                    }
                    if (Operators.CompareString(strCond, "", false) != 0)
                    {
                        strCond = Strings.Mid(strCond, 1, Strings.Len(strCond) - 5);
                    }
                    string extraCond = "";
                    foreach (DataColumn col in withBlock.tblXtra.Columns)
                    {
                        if (col.ColumnMapping != MappingType.Hidden)
                        {
                            if (Operators.CompareString(withBlock.tblXtra.Rows[0][col].ToString(), "", false) != 0)
                            {
                                string cnv_str2;
                                // "begins with", "ends with" and "contains" become LIKE patterns
                                // with % after, before and around the operand, and "=" becomes a
                                // quoted equality. Example: "# contains^|^ab" on column Name gives
                                // Name like '%ab%'.
                                if (Operators.CompareString(withBlock.tblXtra.Rows[0][col].ToString().Substring(0, 2), "# ", false) == 0)
                                {
                                    string advFromTo = Strings.Replace(
                                        withBlock.tblXtra.Rows[0][col].ToString().Substring(2), "'", "''",
                                        1, -1, CompareMethod.Binary);
                                    cnv_str2 = col.ColumnName;

                                    string operatorPart = Strings.Mid(advFromTo, 1,
                                        Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) - 1);
                                    if (Operators.CompareString(operatorPart, "=", false) == 0)
                                    {
                                        cnv_str2 = cnv_str2 + "='" + Strings.Mid(advFromTo,
                                            Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) + 3) + "'";
                                    }
                                    else if (Operators.CompareString(operatorPart, "begins with", false) == 0)
                                    {
                                        cnv_str2 = cnv_str2 + " like '" + Strings.Mid(advFromTo,
                                            Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) + 3) + "%'";
                                    }
                                    else if (Operators.CompareString(operatorPart, "ends with", false) == 0)
                                    {
                                        cnv_str2 = cnv_str2 + " like '%" + Strings.Mid(advFromTo,
                                            Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) + 3) + "'";
                                    }
                                    else if (Operators.CompareString(operatorPart, "contains", false) == 0)
                                    {
                                        cnv_str2 = cnv_str2 + " like '%" + Strings.Mid(advFromTo,
                                            Strings.InStr(advFromTo, "^|^", CompareMethod.Binary) + 3) + "%'";
                                    }
                                }
                                else
                                {
                                    cnv_str2 = col.ColumnName + Strings.Replace(Strings.Replace(
                                        withBlock.tblXtra.Rows[0][col].ToString(),
                                        "^|^",
                                        " ", 1, -1, CompareMethod.Binary),
                                        "^and^", " and " + col.ColumnName + " ",
                                        1, -1, CompareMethod.Binary);
                                }
                                extraCond += cnv_str2 + " and ";
                            }
                        }
                    }
                    if (Operators.CompareString(extraCond, "", false) != 0)
                    {
                        strCond = Conversions.ToString(Operators.AddObject(
                            Interaction.IIf(Operators.CompareString(strCond, "", false) == 0, "", strCond + " and "),
                            Strings.Mid(extraCond, 1, Strings.Len(extraCond) - 5)));
                    }

                    // An empty condition selects every row of the grid table.
                    DataRow[] myRow = tblFrom.Select(strCond);
                    int i, j, k;
                    int UB = myRow.Length - 1;
                    k = 0;
                    for (i = k; i <= UB; i++)
                    {
                        DataRow NewDGVRow = tmpTable.NewRow();
                        for (j = 0; j <= tmpTable.Columns.Count - 1; j++)
                        {
                            if (Information.IsDBNull(myRow[i][j]))
                            {
                                NewDGVRow[j] = DBNull.Value;
                            }
                            else
                            {
                                NewDGVRow[j] = myRow[i][j];
                            }
                        }
                        tmpTable.Rows.Add(NewDGVRow);
                    }
                    tmpTable.AcceptChanges();
                    DataGridView dgv1 = DataGridView1;
                    dgv1.DataSource = tmpTable;
                    ToolStripLabel ssLab = lblDGVTitle;
                    // The fixed text " - Filtered: " and the dialog's condition description are
                    // appended to the current title.
                    ssLab.Text = ssLab.Text + " - Filtered: " + frmFilter.strCondition;
                    dgv1.ReadOnly = true;
                    dgv1.Refresh();
                    dgv1 = null;
                    // This also disables btnFilter, so both filter entry points lead to the same
                    // read-only state.
                    btnFilter.Enabled = false;
                }
                frmFilter = null;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Records the column of every clicked cell so that the column menu handlers know which
        /// column to act on. Row-header clicks store -1.
        /// </summary>
        private void DataGridView1_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                clickedColumn = e.ColumnIndex;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }
    }
}
