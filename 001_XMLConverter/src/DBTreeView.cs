using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace XMLConverter
{
    /// <summary>
    /// Shows a DataSet (the sample DataSet of an XSD) as a tree: a node per table, under it a
    /// node per field reading "field = value" from the table's first row. With XSDdescriptor
    /// set, a field's value can be edited in place (F2 or a second click); the edit goes into
    /// the DataSet and sets Modified.
    /// </summary>
    public class DBTreeView : UserControl
    {
        public TreeView DBtrVw = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
        public Panel BottomPanel = new Panel { Dock = DockStyle.Bottom, Height = 24 };
        public bool XSDdescriptor;
        public bool Modified;
        private DataSet _DataSet;

        public DBTreeView()
        {
            Controls.Add(DBtrVw);
            Controls.Add(BottomPanel);
            DBtrVw.BeforeLabelEdit += DBtrVw_BeforeLabelEdit;
            DBtrVw.AfterLabelEdit += DBtrVw_AfterLabelEdit;
        }

        public DataSet DataSet
        {
            get
            {
                return _DataSet;
            }
            set
            {
                _DataSet = value;
                Modified = false;
                DBtrVw.LabelEdit = XSDdescriptor;
                DBtrVw.BeginUpdate();
                DBtrVw.Nodes.Clear();
                foreach (DataTable tbl in value.Tables)
                {
                    TreeNode tn = DBtrVw.Nodes.Add(tbl.TableName);
                    foreach (DataColumn col in tbl.Columns)
                    {
                        if (col.ColumnMapping == MappingType.Hidden)
                            continue;
                        TreeNode cn = tn.Nodes.Add(col.ColumnName + " = " + (tbl.Rows.Count > 0 ? tbl.Rows[0][col].ToString() : ""));
                        cn.Tag = col;
                    }
                }
                DBtrVw.ExpandAll();
                DBtrVw.EndUpdate();
            }
        }

        /// <summary>
        /// Maps a style name of the settings ("Regular", "Bold", "Italic", "Bold, Italic", ...) to
        /// its FontStyle; an unknown name gives Regular.
        /// </summary>
        public FontStyle FontValue(string styleName)
        {
            FontStyle fs;
            if (Enum.TryParse(styleName, true, out fs))
                return fs;
            return FontStyle.Regular;
        }

        private void DBtrVw_BeforeLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            // Only field nodes are edited, and only their value: the label shows the value alone
            // while it is edited.
            if (!(e.Node.Tag is DataColumn))
                e.CancelEdit = true;
            else
                e.Node.Text = ((DataColumn)e.Node.Tag).Table.Rows.Count > 0 ? ((DataColumn)e.Node.Tag).Table.Rows[0][(DataColumn)e.Node.Tag].ToString() : "";
        }

        private void DBtrVw_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            var col = (DataColumn)e.Node.Tag;
            e.CancelEdit = true;
            try
            {
                if (e.Label != null)
                {
                    if (col.Table.Rows.Count == 0)
                        col.Table.Rows.Add(col.Table.NewRow());
                    col.Table.Rows[0][col] = e.Label == "" ? (object)DBNull.Value : e.Label;
                    Modified = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Field value");
            }
            e.Node.Text = col.ColumnName + " = " + (col.Table.Rows.Count > 0 ? col.Table.Rows[0][col].ToString() : "");
        }
    }
}
