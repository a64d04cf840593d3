using System.Windows.Forms;

namespace XMLConverter
{
    /// <summary>
    /// DataGrid column style for memo (long text) columns: the cell editor is a multi-line text
    /// box with a scroll bar.
    /// </summary>
    public class DataGridMemoColumn : DataGridTextBoxColumn
    {
        public DataGridMemoColumn(string colName)
        {
            MappingName = colName;
            HeaderText = colName;
            TextBox.Multiline = true;
            TextBox.WordWrap = true;
            TextBox.ScrollBars = ScrollBars.Vertical;
        }
    }
}
