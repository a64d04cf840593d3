using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    /// <summary>
    /// Filter dialog over the grid's table (tblGrid). It returns, when Filtered is set:
    /// - tbl: the grid's columns with their types; its first row holds the value a column must
    ///   equal (an empty cell sets no condition);
    /// - tblXtra: the same column names as text; its first row holds a condition per column:
    ///   "# op^|^text" for text (op is =, begins with, ends with or contains), or the date or
    ///   number range that frmFilterDate and frmFilterNumeric build ("op^|^v[^and^op^|^v]");
    /// - strCondition: the conditions in words, for the grid's title.
    /// Hidden columns of tblGrid stay hidden and carry no condition.
    /// </summary>
    public class frmFilter : Form
    {
        public string Title
        {
            get { return Text; }
            set { Text = "Filter - " + value; }
        }
        public string tableName;
        public string ColumnName;
        public bool bBtrDGV;
        public bool Filtered;
        public DataTable tbl;
        public DataTable tblXtra;
        public string strCondition = "";
        private DataTable _tblGrid;
        private readonly DataGridView gridEq = new DataGridView { Dock = DockStyle.Top, Height = 64, AllowUserToAddRows = false, AllowUserToDeleteRows = false };
        private readonly DataGridView gridX = new DataGridView { Dock = DockStyle.Top, Height = 64, AllowUserToAddRows = false, AllowUserToDeleteRows = false, ReadOnly = true };
        private readonly ComboBox cboOp = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(6, 8), Width = 100 };
        private readonly TextBox txtText = new TextBox { Location = new Point(112, 8), Width = 130 };

        public frmFilter()
        {
            cboOp.Items.AddRange(new object[] { "=", "begins with", "ends with", "contains" });
            cboOp.SelectedIndex = 0;
            var cond = new Button { Text = "Condition...", Location = new Point(248, 6), Width = 90 };
            var clear = new Button { Text = "Clear", Location = new Point(344, 6) };
            var ok = new Button { Text = "Filter", Anchor = AnchorStyles.Top | AnchorStyles.Right, Location = new Point(426, 6) };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Top | AnchorStyles.Right, Location = new Point(507, 6) };
            cond.Click += (s, e) => SetCondition();
            gridX.CellDoubleClick += (s, e) => SetCondition();
            clear.Click += btnClear_Click;
            ok.Click += btnOk_Click;
            cancel.Click += (s, e) => Close();
            var bar = new Panel { Dock = DockStyle.Bottom, Height = 36, Width = 590 };
            bar.Controls.AddRange(new Control[] { cboOp, txtText, cond, clear, ok, cancel });
            Controls.Add(gridX);
            Controls.Add(new Label { Dock = DockStyle.Top, Height = 20, Text = "Condition (double-click: a date or number range; for text, the operator and text below):" });
            Controls.Add(gridEq);
            Controls.Add(new Label { Dock = DockStyle.Top, Height = 20, Text = "Equal to:" });
            Controls.Add(bar);
            CancelButton = cancel;
            ClientSize = new Size(590, 214);
            StartPosition = FormStartPosition.CenterParent;
        }

        public DataTable tblGrid
        {
            get { return _tblGrid; }
            set
            {
                _tblGrid = value;
                tbl = new DataTable(value.TableName);
                tblXtra = new DataTable(value.TableName);
                foreach (DataColumn col in value.Columns)
                {
                    tbl.Columns.Add(col.ColumnName, col.DataType).ColumnMapping = col.ColumnMapping;
                    tblXtra.Columns.Add(col.ColumnName, typeof(string)).ColumnMapping = col.ColumnMapping;
                }
                tbl.Rows.Add(tbl.NewRow());
                tblXtra.Rows.Add(tblXtra.NewRow());
                gridEq.DataSource = tbl;
                gridX.DataSource = tblXtra;
            }
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            foreach (DataGridView g in new[] { gridEq, gridX })
            {
                foreach (DataGridViewColumn c in g.Columns)
                {
                    c.Visible = tbl.Columns[c.DataPropertyName].ColumnMapping != MappingType.Hidden;
                    c.SortMode = DataGridViewColumnSortMode.NotSortable;
                }
                // "Filter Column" opens the dialog on the clicked column.
                if (!string.IsNullOrEmpty(ColumnName) && g.Columns.Contains(ColumnName) && g.Columns[ColumnName].Visible)
                    g.CurrentCell = g.Rows[0].Cells[ColumnName];
            }
        }

        /// <summary>
        /// Sets the condition of gridX's current column: a date column opens frmFilterDate, a
        /// number column frmFilterNumeric, and a text column takes the operator and text below.
        /// </summary>
        private void SetCondition()
        {
            if (gridX.CurrentCell == null)
                return;
            string name = gridX.Columns[gridX.CurrentCell.ColumnIndex].DataPropertyName;
            Type t = tbl.Columns[name].DataType;
            string cur = Conversions.ToString(tblXtra.Rows[0][name] is DBNull ? "" : tblXtra.Rows[0][name]);
            if (cur.StartsWith("# "))
                cur = "";
            string xpresn;
            if (t == typeof(DateTime))
            {
                var f = new frmFilterDate { Xpresn = cur, Text = name };
                f.ShowDialog(this);
                xpresn = f.Xpresn;
                f.Dispose();
            }
            else if (t == typeof(string) || t == typeof(bool) || t == typeof(char) || t == typeof(Guid) || t == typeof(object))
                xpresn = txtText.Text == "" ? "" : "# " + cboOp.Text + "^|^" + txtText.Text;
            else
            {
                var f = new frmFilterNumeric { Xpresn = cur, Text = name };
                f.ShowDialog(this);
                xpresn = f.Xpresn;
                f.Dispose();
            }
            tblXtra.Rows[0][name] = xpresn;
        }

        private void btnClear_Click(object sender, EventArgs e)
        {
            gridEq.EndEdit();
            foreach (DataColumn col in tbl.Columns)
            {
                tbl.Rows[0][col] = DBNull.Value;
                tblXtra.Rows[0][col.ColumnName] = DBNull.Value;
            }
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            gridEq.EndEdit();
            strCondition = "";
            foreach (DataColumn col in tbl.Columns)
            {
                if (col.ColumnMapping == MappingType.Hidden)
                    continue;
                if (tbl.Rows[0][col].ToString() != "")
                    strCondition += col.ColumnName + " = " + tbl.Rows[0][col].ToString() + "; ";
                string x = tblXtra.Rows[0][col.ColumnName].ToString();
                if (x != "")
                    strCondition += col.ColumnName + " " + Strings.Replace(Strings.Replace(Strings.Replace(x, "# ", "", 1, 1), "^|^", " "), "^and^", " and ") + "; ";
            }
            if (strCondition != "")
                strCondition = Strings.Mid(strCondition, 1, Strings.Len(strCondition) - 2);
            Filtered = true;
            Close();
        }
    }
}
