using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Kind of a .NET type name ("String", "Int32" …) in the filter expression and the TransX
        /// columns, in the codes of the console's XlsColDataType: 1 text, 2 date, 3 number, 4 null,
        /// 5 logical, 6 byte, 7 guid, 8 time, 9 decimal, 0 anything else (quoted as text).
        /// </summary>
        private static int ColumnDataType(string typeName)
        {
            switch (Strings.UCase(typeName))
            {
                case "STRING": case "CHAR": return 1;
                case "DATETIME": return 2;
                case "DOUBLE": case "SINGLE": case "INT16": case "INT32": case "INT64": case "UINT16": case "UINT32": case "UINT64": case "SBYTE": return 3;
                case "DBNULL": return 4;
                case "BOOLEAN": return 5;
                case "BYTE": return 6;
                case "GUID": return 7;
                case "TIMESPAN": return 8;
                case "DECIMAL": return 9;
            }
            return 0;
        }

        /// <summary>
        /// Sets a column's DisplayIndex. Mono's grid orders columns of equal DisplayIndex by their
        /// index, so the assignment may leave the column where it was; then every column is sent
        /// to the end in the wanted order, and the grid is painted anew. Out of range targets
        /// throw, as the assignment does on .NET.
        /// </summary>
        private void SetDisplayIndex(DataGridViewColumn column, int target)
        {
            column.DisplayIndex = target;
            if (column.DisplayIndex == target) return;
            var order = DataGridView1.Columns.Cast<DataGridViewColumn>().OrderBy(c => c.DisplayIndex).Where(c => c != column).ToList();
            order.Insert(target, column);
            foreach (var c in order) c.DisplayIndex = order.Count;
            DataGridView1.Invalidate(true);
        }

        /// <summary>
        /// A right click on a column header opens the column menu that tvwData_AfterSelect gives
        /// each header cell; Mono's grid does not open a header cell's own menu.
        /// </summary>
        private void DataGridView1_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right)
                return;
            DataGridView1_CellClick(sender, new DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex));
            menuColumn.Show(Cursor.Position);
        }

        /// <summary>
        /// The grid's Print button: the grid as it is shown (visible columns in display order, the
        /// title with any filter) in DataGridViewPrintPreview, which prints it or saves it as a
        /// picture. The page settings are File > Page Setup's.
        /// </summary>
        private void btnPrint_Click(object sender, EventArgs e)
        {
            try
            {
                PrintDocument2.DefaultPageSettings = PrintDocument1.DefaultPageSettings;
                _gridPrinter = new DataGridViewPrint(PrintDocument2, DataGridView1, false) { Title = lblDGVTitle.Text };
                // The page count for the footer's "Page n of m", found as the preview finds it.
                PageSettings ps = PrintDocument2.DefaultPageSettings;
                Graphics g = Graphics.FromImage(new Bitmap(ps.PaperSize.Width, ps.PaperSize.Height));
                _printPageNumber = 0;
                _printPageCount = 0;
                do
                    _printPageCount = checked(_printPageCount + 1);
                while (_gridPrinter.Print(g, 0, 0));
                var preview = new DataGridViewPrintPreview(_gridPrinter, DataGridView1) { Document = PrintDocument2, Text = lblDGVTitle.Text, WindowState = FormWindowState.Maximized };
                preview.ShowDialog(this);
                preview.Dispose();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, "Print", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                ProjectData.ClearProjectError();
            }
        }

        private void PrintDocument2_PrintPage(object sender, PrintPageEventArgs e)
        {
            _printPageNumber = checked(_printPageNumber + 1);
            e.HasMorePages = _gridPrinter.Print(e.Graphics, _printPageNumber, _printPageCount);
            if (!e.HasMorePages)
                _printPageNumber = 0;
        }

        /// <summary>
        /// One page of the target (the text of the right pane) for PrintDocument1: the target's
        /// name on top, then the lines that fit, long lines cut at the margin; a page number at
        /// the foot. After the last page the next print starts again at the first line.
        /// </summary>
        private void PrintDocument1_PrintPage(object sender, PrintPageEventArgs e)
        {
            string[] lines = XMLVw.rchTextBox.Lines;
            Font font = XMLVw.rchTextBox.Font;
            float lineH = font.GetHeight(e.Graphics);
            float y = e.MarginBounds.Top;
            _printPageNumber = checked(_printPageNumber + 1);
            if (_printPageNumber == 1)
            {
                _printRowIndex = 0;
                _printTitle = lblTarget.Text;
                e.Graphics.DrawString(_printTitle, new Font(font, FontStyle.Bold), Brushes.Black, e.MarginBounds.Left, y);
                y += lineH * 2;
            }
            var fmt = new StringFormat { FormatFlags = StringFormatFlags.NoWrap, Trimming = StringTrimming.None };
            while (_printRowIndex < lines.Length && y + lineH <= e.MarginBounds.Bottom)
            {
                e.Graphics.DrawString(lines[_printRowIndex], font, Brushes.Black, new RectangleF(e.MarginBounds.Left, y, e.MarginBounds.Width, lineH), fmt);
                _printRowIndex = checked(_printRowIndex + 1);
                y += lineH;
            }
            e.Graphics.DrawString("Page " + _printPageNumber, font, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom + lineH);
            _printMorePages = _printRowIndex < lines.Length;
            e.HasMorePages = _printMorePages;
            if (!_printMorePages)
                _printPageNumber = 0;
        }

        // File > Page Setup, Print Preview and Print Target, all on PrintDocument1.
        private void ToolStripMenuItem23_Click(object sender, EventArgs e) => PrintTry(() => PageSetupDialog1.ShowDialog(this));

        private void ToolStripMenuItem24_Click(object sender, EventArgs e) => PrintTry(() => PrintPreviewDialog1.ShowDialog(this));

        private void ToolStripMenuItem25_Click(object sender, EventArgs e) => PrintTry(() =>
        {
            if (PrintDialog1.ShowDialog(this) == DialogResult.OK)
                PrintDocument1.Print();
        });

        /// <summary>
        /// Runs a print step from the first page; a missing printer or another failure is told in
        /// a message.
        /// </summary>
        private void PrintTry(Action printStep)
        {
            try
            {
                _printPageNumber = 0;
                printStep();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, "Print", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                ProjectData.ClearProjectError();
            }
        }
    }
}
