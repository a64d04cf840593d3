using System.Collections.Generic;
using System.Data;

namespace XMLConverter
{
    /// <summary>
    /// Rows with distinct values in one column (the column menu's "Unique Rows Only").
    /// </summary>
    public class DataTableDistinct
    {
        /// <summary>
        /// Returns a copy of SourceTable's structure holding, for each value of FieldName, the
        /// first row that has it, in the order of RowFilter/sort (sorted by FieldName when
        /// bSort is set). Every column is kept, so the grid keeps its column positions.
        /// </summary>
        public DataTable SelectDistinct(DataTable SourceTable, string FieldName, bool bSort, string RowFilter)
        {
            DataTable dt = SourceTable.Clone();
            var seen = new HashSet<object>();
            foreach (DataRow dr in SourceTable.Select(RowFilter, bSort ? "[" + FieldName + "]" : ""))
            {
                if (seen.Add(dr[FieldName]))
                    dt.ImportRow(dr);
            }
            dt.AcceptChanges();
            return dt;
        }
    }
}
