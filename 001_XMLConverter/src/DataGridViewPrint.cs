using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace XMLConverter
{
    /// <summary>
    /// Prints a DataGridView page by page: an optional title on the first page, the column
    /// headers on every page, the rows that fit, and an optional footer with the page number.
    /// Each Print call draws the next page and returns whether rows are left; after the last
    /// page the next call starts again at the first row. Page size and margins come from the
    /// PrintDocument's default page settings; columns wider than the page are scaled down.
    /// </summary>
    public class DataGridViewPrint
    {
        private readonly PrintDocument printDoc;
        private readonly DataGridView dgv;
        private int nextRow;

        public bool printBlackWhite;
        public bool PrintTitle = true;
        public string Title = "";
        public Font TitleFont = new Font("Tahoma", 12f, FontStyle.Bold);
        public StringAlignment TitleAlignment = StringAlignment.Center;
        public bool PrintFooter = true;
        public string Footer = "";
        public Font FooterFont = new Font("Tahoma", 8f);
        public StringAlignment FooterAlignment = StringAlignment.Center;

        public DataGridViewPrint(PrintDocument pd, DataGridView dg, bool bBlackWhite)
        {
            printDoc = pd;
            dgv = dg;
            printBlackWhite = bBlackWhite;
        }

        public bool Print(Graphics g, int currentPage, int pagesCount)
        {
            float left = printDoc.DefaultPageSettings.Margins.Left;
            float top = printDoc.DefaultPageSettings.Margins.Top;
            return Print(g, ref left, ref top, false, currentPage, pagesCount);
        }

        /// <summary>
        /// Draws the next page with its top left corner at left/top; top comes back below the
        /// last drawn row. bWhitePage first paints the page white (for pictures, whose
        /// background is otherwise transparent).
        /// </summary>
        public bool Print(Graphics g, ref float left, ref float top, bool bWhitePage, int currentPage, int pagesCount)
        {
            PageSettings ps = printDoc.DefaultPageSettings;
            float pageW = (ps.Landscape ? ps.PaperSize.Height : ps.PaperSize.Width) - ps.Margins.Left - ps.Margins.Right;
            float pageH = (ps.Landscape ? ps.PaperSize.Width : ps.PaperSize.Height) - ps.Margins.Top - ps.Margins.Bottom;
            float bottom = top + pageH;
            if (bWhitePage)
                g.FillRectangle(Brushes.White, left - ps.Margins.Left, top - ps.Margins.Top, pageW + ps.Margins.Left + ps.Margins.Right, pageH + ps.Margins.Top + ps.Margins.Bottom);

            var cols = new List<DataGridViewColumn>();
            float total = 0;
            foreach (DataGridViewColumn col in dgv.Columns)
                if (col.Visible)
                    cols.Add(col);
            cols.Sort((a, b) => a.DisplayIndex.CompareTo(b.DisplayIndex));
            foreach (DataGridViewColumn col in cols)
                total += col.Width;
            float scale = total > pageW ? pageW / total : 1f;

            Font font = dgv.Font;
            float rowH = font.GetHeight(g) + 6;
            var fmt = new StringFormat { Trimming = StringTrimming.EllipsisCharacter, FormatFlags = StringFormatFlags.NoWrap, LineAlignment = StringAlignment.Center };
            float footerH = PrintFooter ? FooterFont.GetHeight(g) + 6 : 0;

            if (nextRow == 0 && PrintTitle && Title != "")
            {
                float titleH = TitleFont.GetHeight(g) + 8;
                g.DrawString(Title, TitleFont, Brushes.Black, new RectangleF(left, top, pageW, titleH), new StringFormat { Alignment = TitleAlignment });
                top += titleH;
            }

            // Column headers
            var headerFont = new Font(font, FontStyle.Bold);
            float x = left;
            foreach (DataGridViewColumn col in cols)
            {
                var rc = new RectangleF(x, top, col.Width * scale, rowH);
                if (!printBlackWhite)
                    g.FillRectangle(Brushes.LightGray, rc);
                g.DrawRectangle(Pens.Black, rc.X, rc.Y, rc.Width, rc.Height);
                g.DrawString(col.HeaderText.Replace("\n", " "), headerFont, Brushes.Black, rc, fmt);
                x += rc.Width;
            }
            top += rowH;

            // Rows, as many as fit above the footer (at least one, so that every page moves on)
            int firstRow = nextRow;
            while (nextRow < dgv.Rows.Count && !dgv.Rows[nextRow].IsNewRow && (top + rowH <= bottom - footerH || nextRow == firstRow))
            {
                DataGridViewRow row = dgv.Rows[nextRow];
                x = left;
                foreach (DataGridViewColumn col in cols)
                {
                    var rc = new RectangleF(x, top, col.Width * scale, rowH);
                    DataGridViewCellStyle st = row.Cells[col.Index].InheritedStyle;
                    if (!printBlackWhite && !st.BackColor.IsEmpty && st.BackColor != Color.White)
                        using (var b = new SolidBrush(st.BackColor))
                            g.FillRectangle(b, rc);
                    g.DrawRectangle(Pens.Black, rc.X, rc.Y, rc.Width, rc.Height);
                    using (var b = new SolidBrush(printBlackWhite || st.ForeColor.IsEmpty ? Color.Black : st.ForeColor))
                        g.DrawString(Convert.ToString(row.Cells[col.Index].FormattedValue), font, b, rc, fmt);
                    x += rc.Width;
                }
                top += rowH;
                nextRow++;
            }

            if (PrintFooter)
            {
                string text = Footer + (currentPage > 0 ? (Footer == "" ? "" : "   ") + "Page " + currentPage + (pagesCount > 0 ? " of " + pagesCount : "") : "");
                g.DrawString(text, FooterFont, Brushes.Black, new RectangleF(left, bottom - footerH, pageW, footerH), new StringFormat { Alignment = FooterAlignment, LineAlignment = StringAlignment.Far });
            }

            bool more = nextRow < dgv.Rows.Count && !dgv.Rows[nextRow].IsNewRow;
            if (!more)
                nextRow = 0;
            return more;
        }
    }
}
