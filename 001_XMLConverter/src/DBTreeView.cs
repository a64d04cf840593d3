using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace XMLConverter
{
    /// <summary>
    /// Shows a DataSet (the sample DataSet of an XSD) as a tree: a node per table, under it a
    /// node per field reading "field = value" from the table's first row, the field's DataColumn
    /// in its Tag. Modified is for the caller to set when it edits the DataSet.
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
                DBtrVw.BeginUpdate();
                DBtrVw.Nodes.Clear();
                foreach (DataTable tbl in value.Tables)
                {
                    TreeNode tn = DBtrVw.Nodes.Add(tbl.TableName);
                    foreach (DataColumn col in tbl.Columns)
                    {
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
    }
}
