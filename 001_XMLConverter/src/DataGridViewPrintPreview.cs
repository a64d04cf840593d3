/*
 * Shows a print-preview dialog for a DataGridView and adds two toolbar buttons: one prints the
 * grid, the other renders every page into one tall bitmap and saves it as an image file. Both
 * buttons first count pages by drawing the grid onto a scratch bitmap until the page printer
 * reports no more pages. They then copy title and footer settings from the DataGridViewPrint
 * passed to the constructor onto a fresh printer object. Printing is driven by the PrintPage
 * handler, which advances currentPage on each call, so printObj and PagesCount must be ready
 * before Document.Print() starts. SaveImage separately captures the dialog window itself as an
 * image.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;

namespace XMLConverter
{
    public class DataGridViewPrintPreview : PrintPreviewDialog
    {

        /// <summary>
        /// Weak references to every constructed instance, so the list never keeps a dialog alive;
        /// shared by all instances and guarded by locking on the list.
        /// </summary>
        private static List<WeakReference> @__ENCList = new List<WeakReference>();

        [DebuggerNonUserCode()]
        private static void __ENCAddToList(object value)
        {
            List<WeakReference> __ENCList = DataGridViewPrintPreview.__ENCList;
            lock (__ENCList)
            {
                // Compaction runs only when the next Add would grow the list: live entries slide
                // forward over dead ones and the tail is cut off. Example: capacity 4 with 2 live
                // entries leaves 2 entries, capacity 2, and the Add below then grows it again.
                if (DataGridViewPrintPreview.__ENCList.Count == DataGridViewPrintPreview.__ENCList.Capacity)
                {
                    int index = 0;
                    int num = checked(DataGridViewPrintPreview.__ENCList.Count - 1);
                    int index2 = 0;
                    while (index2 <= num)
                    {
                        WeakReference weakReference = DataGridViewPrintPreview.__ENCList[index2];
                        if (weakReference.IsAlive)
                        {
                            if (index2 != index)
                            {
                                DataGridViewPrintPreview.__ENCList[index] = DataGridViewPrintPreview.__ENCList[index2];
                            }
                            index = checked(index + 1);
                        }
                        index2 = checked(index2 + 1);
                    }
                    DataGridViewPrintPreview.__ENCList.RemoveRange(index, checked(DataGridViewPrintPreview.__ENCList.Count - index));
                    // Shrinking Capacity to Count makes the next compaction happen as soon as the
                    // list fills again.
                    DataGridViewPrintPreview.__ENCList.Capacity = DataGridViewPrintPreview.__ENCList.Count;
                }
                DataGridViewPrintPreview.__ENCList.Add(new WeakReference(RuntimeHelpers.GetObjectValue(value)));
            }
        }

        /// <summary>
        /// Template printer passed in by the caller; only its title, footer and black-and-white
        /// settings are read, and each button click copies them onto a new printObj.
        /// </summary>
        private DataGridViewPrint m_printObj;
        /// <summary>
        /// Printer actually used for the current print or save; replaced on every click and read by
        /// the PrintPage handler.
        /// </summary>
        private DataGridViewPrint printObj;
        private DataGridView dGrid;

        private Button _btnPrint;
        private Button btnPrint
        {
            [DebuggerNonUserCode]
            get
            {
                return _btnPrint;
            }
            // Each setter moves the Click handler from the old button to the new one; the newly
            // built delegate equals the one added earlier (same target and method), so -= removes
            // it.
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = new EventHandler(btnPrint_Click);
                if (_btnPrint != null)
                {
                    _btnPrint.Click -= value2;
                }
                _btnPrint = value;
                if (_btnPrint != null)
                {
                    _btnPrint.Click += value2;
                }
            }
        }

        private Button _btnSave;
       private  Button btnSave
        {
            [DebuggerNonUserCode]
            get
            {
                return _btnSave;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler value2 = new EventHandler(btnSave_Click);
                if (_btnSave != null)
                {
                    _btnSave.Click -= value2;
                }
                _btnSave = value;
                if (_btnSave != null)
                {
                    _btnSave.Click += value2;
                }
            }
        }


        private System.Drawing.Printing.PrintDocument _printDocument1;
        private System.Drawing.Printing.PrintDocument printDocument1
        {
            [DebuggerNonUserCode]
            get
            {
                return _printDocument1;
            }
            // Assigning this property is what hooks printDocument1_PrintPage to a PrintDocument;
            // btnPrint_Click assigns the dialog's Document here so its pages come to that handler.
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                PrintPageEventHandler value2 = new PrintPageEventHandler(printDocument1_PrintPage);
                if (_printDocument1 != null)
                {
                    _printDocument1.PrintPage -= value2;
                }
                _printDocument1 = value;
                if (_printDocument1 != null)
                {
                    _printDocument1.PrintPage += value2;
                }
            }
        }

        private SaveFileDialog _dlgSave;
        private SaveFileDialog dlgSave
        {
            [DebuggerNonUserCode]
            get
            {
                return _dlgSave;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _dlgSave = value;
            }
        }

        private ImagingVariables myImages;
        private ToolTip toolTip1;
        /// <summary>
        /// Page number of the page being printed; reset to 0 before printing and incremented before
        /// each page, so the first page is 1.
        /// </summary>
        private int currentPage;
        /// <summary>
        /// Total page count, filled by bulidImageOfTable; while it is non-zero the clicks reuse it
        /// instead of counting again.
        /// </summary>
        public int PagesCount;

        /// <summary>
        /// pr must be a DataGridViewPrint (the cast throws otherwise). The buttons and myImages are
        /// created before building_toolbar, which reads all three.
        /// </summary>
        public DataGridViewPrintPreview(Object pr, DataGridView dg)
        {
            DataGridViewPrintPreview.__ENCAddToList(this);

            btnPrint = new Button();
            btnSave = new Button();
            printDocument1 = new PrintDocument();
            myImages = new ImagingVariables();
            this.currentPage = 0;
            this.PagesCount = 0;

            building_toolbar();

            m_printObj = (DataGridViewPrint)pr;
            dGrid = dg;

            //Tooltip
            toolTip1 = new ToolTip();
            // Tooltip texts come from zCommon; the tooltips are set after the buttons exist.
            toolTip1.SetToolTip(btnPrint, XMLConverter.zCommon.srt_print);
            toolTip1.SetToolTip(btnSave, XMLConverter.zCommon.srt_Save);
        }

        //UserForm overrides dispose to clean up the component list.
        private System.ComponentModel.IContainer components;


        /// <summary>
        /// Sets up the print button (22x20 at 1,1, image only) and the save button (100x22 at
        /// 225,0, image plus text), creates the save dialog and adds both buttons to the form. Any
        /// exception is recorded and cleared, so a failure here leaves the buttons partly set up
        /// without a message.
        /// </summary>
        [DebuggerStepThrough()]
        private void building_toolbar()
        {
            try
            {
                Button argbutton = btnPrint;
                argbutton.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Bold, GraphicsUnit.Point, Convert.ToByte(0));
                argbutton.Location = new Point(1, 1);
                argbutton.Name = "btn0";
                argbutton.Size = new Size(22, 20);
                argbutton.Image = myImages.StringImage(myImages.gifPrint);
                argbutton.ImageAlign = ContentAlignment.MiddleCenter;
                argbutton.TabIndex = 0;
                argbutton.Text = "";
                argbutton = null;
                Button argbutton1 = btnSave;
                argbutton1.Font = new Font("Microsoft Sans Serif", 8.25f, FontStyle.Bold, GraphicsUnit.Point, Convert.ToByte(0));
                argbutton1.Location = new Point(225, 0);
                argbutton1.Name = "btn1";
                argbutton1.Size = new Size(100, 22);
                argbutton1.Image = myImages.StringImage(myImages.gifSave);
                argbutton1.ImageAlign = ContentAlignment.MiddleLeft;
                argbutton1.TabIndex = 1;
                argbutton1.Text = "    Save to file";
                argbutton1 = null;
                dlgSave = new SaveFileDialog();
                Controls.AddRange(new Control[]
				{
					btnPrint,
					btnSave
				});
                // BringToFront puts the buttons above the dialog's other controls in z-order so
                // they stay visible and clickable.
                btnSave.BringToFront();
                btnPrint.BringToFront();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Disposes the components container if one was set, then lets the base dialog release its
        /// own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Prints the grid through the dialog's Document. Any exception is recorded and cleared, so
        /// a failed print ends silently.
        /// </summary>
        private void btnPrint_Click(System.Object Sender, System.EventArgs e)
        {
            try
            {
                // Routes the Document's PrintPage events to printDocument1_PrintPage through the
                // property setter; this must happen before Print() below.
                this.printDocument1 = this.Document;

                //We need to compute the number of pages to print.
                if (this.PagesCount == 0)
                {
                    this.bulidImageOfTable();
                }
                // Reset so the handler starts again at page 1 on every print.
                this.currentPage = 0;

                // A fresh printer on the same document and grid, given the caller's colour mode
                // and title/footer settings, so each print starts from the first row.
                this.printObj = new DataGridViewPrint(printDocument1, this.dGrid, m_printObj.printBlackWhite);
                this.printObj.printBlackWhite = m_printObj.printBlackWhite;
                this.printObj.PrintTitle = m_printObj.PrintTitle;
                this.printObj.Title = m_printObj.Title;
                this.printObj.TitleFont = m_printObj.TitleFont;
                this.printObj.TitleAlignment = m_printObj.TitleAlignment;
                this.printObj.PrintFooter = m_printObj.PrintFooter;
                this.printObj.Footer = m_printObj.Footer;
                this.printObj.FooterFont = m_printObj.FooterFont;
                this.printObj.FooterAlignment = m_printObj.FooterAlignment;
                // Print() raises PrintPage once per page, and the handler keeps going while
                // printObj reports more pages.
                this.Document.Print();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Prints one page: advances currentPage and asks printObj whether another page follows. If
        /// Print throws, the exception is swallowed and HasMorePages keeps its default of false, so
        /// printing stops.
        /// </summary>
        void printDocument1_PrintPage(System.Object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            try
            {
                this.currentPage = checked(this.currentPage + 1);
                e.HasMorePages = this.printObj.Print(e.Graphics, this.currentPage, this.PagesCount);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Renders all pages into one bitmap, asks for a file name and type, and saves. Errors
        /// while saving show a message; errors before that are recorded and cleared silently.
        /// </summary>
        private void btnSave_Click(System.Object Sender, System.EventArgs e)
        {
            try
            {
                //We need to compute the number of pages to print.
                if (this.PagesCount == 0)
                {
                    this.bulidImageOfTable();
                }

                this.printObj = new DataGridViewPrint(Document, this.dGrid, m_printObj.printBlackWhite);
                this.printObj.printBlackWhite = m_printObj.printBlackWhite;
                this.printObj.PrintTitle = m_printObj.PrintTitle;
                this.printObj.Title = m_printObj.Title;
                this.printObj.TitleFont = m_printObj.TitleFont;
                this.printObj.TitleAlignment = m_printObj.TitleAlignment;
                this.printObj.PrintFooter = m_printObj.PrintFooter;
                this.printObj.Footer = m_printObj.Footer;
                this.printObj.FooterFont = m_printObj.FooterFont;
                this.printObj.FooterAlignment = m_printObj.FooterAlignment;
                Bitmap argbitmap = new Bitmap(1, 1);
                // Each page gets Top + PaperHeight - Bottom pixels of height. Example: Top 100,
                // Height 1100, Bottom 100 and 3 pages give a bitmap 1100 wide and 3300 high. The
                // 1x1 bitmap only supplies a pixel format.
                Bitmap argimage = new Bitmap(Document.DefaultPageSettings.PaperSize.Width, (Document.DefaultPageSettings.Margins.Top + Document.DefaultPageSettings.PaperSize.Height - Document.DefaultPageSettings.Margins.Bottom) * this.PagesCount, argbitmap.PixelFormat);
                Graphics g = Graphics.FromImage(argimage);
                string strFilter = "";

                bool st = true;
                int i = 0;
                // Draws page i, for i = 1, 2, ..., onto the shared Graphics until Print returns
                // false; left and top are passed by ref, so Print may move them.
                while (st)
                {
                    i++;
                    Margins margins = Document.DefaultPageSettings.Margins;
                    float left = margins.Left;
                    // Vertical start of page i: Top + (Height - Bottom) * (i - 1). With the
                    // numbers above, page 1 starts at 100 and page 2 at 1100.
                    float top = Document.DefaultPageSettings.Margins.Top + (Document.DefaultPageSettings.PaperSize.Height - Document.DefaultPageSettings.Margins.Bottom) * (i - 1);
                    st = this.printObj.Print(g, ref left, ref top, true, i, this.PagesCount);
                    // The left offset returned by Print is rounded and written into the Margins
                    // object read at the start of this iteration.
                    margins.Left = checked((int)Math.Round((double)left));
                }

                try
                {
                    // Order matters: FilterIndex - 1 indexes this array, and the format checks
                    // below refer to positions 1 to 7.
                    string[] myExt = { "bmp", "emf", "exif", "gif", "jpg", "png", "tiff", "wmf" };
                    int j;
                    dlgSave.Title = "Save as image file";
                    //set default file name based on Title 
                    dlgSave.FileName = Conversions.ToString(Interaction.IIf(Operators.CompareString(this.printObj.Title, "", false) == 0, "PrintImage.bmp", removeSpecialChars(this.printObj.Title)));

                    checked
                    {
                        for (i = 0; i <= myExt.GetUpperBound(0); i++)
                        {
                            // Each extension is written twice so one filter entry is the pair
                            // description|pattern, e.g. "*.bmp|*.bmp|*.emf|*.emf|...". Mid then
                            // drops the trailing pipe.
                            for (j = 0; j <= 1; j++)
                            {
                                strFilter = strFilter + "*." + myExt[i] + "|";
                            }
                        }
                    }
                    dlgSave.Filter = Strings.Mid(strFilter, 1, Strings.Len(strFilter) - 1);
                    if (dlgSave.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        string strFileName1 = dlgSave.FileName;
                        try
                        {
                            checked
                            {
                                // FilterIndex is 1-based. If the trimmed, lowercased name does not
                                // already end with the chosen type's extension, that extension is
                                // appended. Example: "Report" with the fifth filter becomes
                                // "Report.jpg".
                                if(!(Strings.LCase(Strings.Trim(strFileName1)).EndsWith("." + myExt[dlgSave.FilterIndex - 1])))
                                {
                                    strFileName1 = strFileName1 + "." + myExt[dlgSave.FilterIndex - 1];
                                }
                            }
                        }
                        catch(Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            // If the check above throws, the extension is appended anyway so the
                            // name still gets a type.
                            strFileName1 = strFileName1 + "." + myExt[checked(dlgSave.FilterIndex - 1)];
                            ProjectData.ClearProjectError();
                        }
                        string strFileName = strFileName1.ToLower();
                        System.Drawing.Imaging.ImageFormat imgFormat;

                        // The format comes from the final extension of the lowercased name.
                        // ".jpeg" and ".tif" are also accepted, and anything unmatched falls back
                        // to Bmp.
                        if (strFileName.EndsWith("." + myExt[1]))
                        {
                            imgFormat = System.Drawing.Imaging.ImageFormat.Emf;
                        }
                        else
                        {
                            if (strFileName.EndsWith("." + myExt[2]))
                            {
                                imgFormat = System.Drawing.Imaging.ImageFormat.Exif;
                            }
                            else
                            {
                                if (strFileName.EndsWith("." + myExt[3]))
                                {
                                    imgFormat = System.Drawing.Imaging.ImageFormat.Gif;
                                }
                                else
                                {
                                    if (strFileName.EndsWith("." + myExt[4]) || strFileName.EndsWith(".jpeg"))
                                    {
                                        imgFormat = System.Drawing.Imaging.ImageFormat.Jpeg;
                                    }
                                    else
                                    {
                                        if (strFileName.EndsWith("." + myExt[5]))
                                        {
                                            imgFormat = System.Drawing.Imaging.ImageFormat.Png;
                                        }
                                        else
                                        {
                                            if (strFileName.EndsWith("." + myExt[6]) || strFileName.EndsWith(".tif"))
                                            {
                                                imgFormat = System.Drawing.Imaging.ImageFormat.Tiff;
                                            }
                                            else
                                            {
                                                if (strFileName.EndsWith("." + myExt[7]))
                                                {
                                                    imgFormat = System.Drawing.Imaging.ImageFormat.Wmf;
                                                }
                                                else
                                                {
                                                    imgFormat = System.Drawing.Imaging.ImageFormat.Bmp;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }

                        // Bmp is saved with the path-only overload; every other type passes its
                        // ImageFormat.
                        if (imgFormat.Equals(System.Drawing.Imaging.ImageFormat.Bmp))
                            argimage.Save(strFileName1);
                        else
                            argimage.Save(strFileName1, imgFormat);
                    }
                    // The Graphics and bitmaps are disposed only on this path; when an exception
                    // jumps to the catch below, they are left to the garbage collector.
                    g.Dispose();
                    argimage.Dispose();
                    argbitmap.Dispose();
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception ex2 = ex;
                    MessageBox.Show(ex2.Message + "\nFile cannot be saved!", "Error");
                    ProjectData.ClearProjectError();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Counts pages by drawing the grid, one page per call, onto a single page-sized scratch
        /// bitmap until Print reports no further page. Each call counts one page, so three calls
        /// give PagesCount 3. The count is added to the current PagesCount, which is why callers
        /// run this only while it is zero. It also replaces printObj, so callers build a new
        /// printer afterwards.
        /// </summary>
        private void bulidImageOfTable()
        {
            // Black-and-white mode is forced here because only the page count is needed, not the
            // drawn output.
            this.printObj = new DataGridViewPrint(Document, this.dGrid, true);
            Bitmap argbitmap = new Bitmap(1, 1);
            Bitmap argimage = new Bitmap(Document.DefaultPageSettings.PaperSize.Width, Document.DefaultPageSettings.PaperSize.Height, argbitmap.PixelFormat);
            Graphics g = Graphics.FromImage(argimage);
            bool st = true;
            while (st)
            {
                PagesCount = checked(PagesCount + 1);
                st = this.printObj.Print(g, 0, 0);
            }
            g.Dispose();
            argimage.Dispose();
            argbitmap.Dispose();
        }

        /// <summary>
        /// Captures the dialog window itself, not the printed pages: the form is painted into a
        /// bitmap of its own Width and Height and saved in a format chosen by the file's suffix,
        /// using the zCommon suffix constants.
        /// </summary>
        public void SaveImage(string sFile)
        {
            Bitmap bmp = new Bitmap(Width, Height);
            System.Drawing.Imaging.ImageFormat imgfmt;
            Graphics g = Graphics.FromImage(bmp);
            PaintEventArgs pe = new PaintEventArgs(g, new Rectangle(Point.Empty, bmp.Size));
            // InvokePaint draws the form's paint output into the bitmap's Graphics instead of the
            // screen.
            this.InvokePaint(this, pe);
            string sf = sFile.ToLower();

            if (sf.EndsWith(XMLConverter.zCommon.strEmf))
            {
                imgfmt = System.Drawing.Imaging.ImageFormat.Emf;
            }
            else
            {
                if (sf.EndsWith(XMLConverter.zCommon.strExif))
                {
                    imgfmt = System.Drawing.Imaging.ImageFormat.Exif;
                }
                else
                {
                    if (sf.EndsWith(XMLConverter.zCommon.strGif))
                    {
                        imgfmt = System.Drawing.Imaging.ImageFormat.Gif;
                    }
                    else
                    {
                        if (sf.EndsWith(XMLConverter.zCommon.strJpg) || sf.EndsWith(XMLConverter.zCommon.strJpeg))
                        {
                            imgfmt = System.Drawing.Imaging.ImageFormat.Jpeg;
                        }
                        else
                        {
                            if (sf.EndsWith(XMLConverter.zCommon.strPng))
                            {
                                imgfmt = System.Drawing.Imaging.ImageFormat.Png;
                            }
                            else
                            {
                                if (sf.EndsWith(XMLConverter.zCommon.strTif) || sf.EndsWith(XMLConverter.zCommon.strTiff))
                                {
                                    imgfmt = System.Drawing.Imaging.ImageFormat.Tiff;
                                }
                                else
                                {
                                    if (sf.EndsWith(XMLConverter.zCommon.strWmf))
                                    {
                                        imgfmt = System.Drawing.Imaging.ImageFormat.Wmf;
                                    }
                                    else
                                    {
                                        imgfmt = System.Drawing.Imaging.ImageFormat.Bmp;
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Unlike btnSave_Click, the format is passed explicitly here for Bmp too.
            bmp.Save(sFile, imgfmt);
            g.Dispose();
            bmp.Dispose();
            pe.Dispose();
        }
        /// <summary>
        /// Keeps only ASCII digits (48-57), uppercase letters (65-90) and lowercase letters
        /// (97-122), dropping spaces and punctuation. Example: "Q1 Report-A" becomes "Q1ReportA";
        /// empty input gives "". Any exception returns "".
        /// </summary>
        private string removeSpecialChars(string strInput)
        {
            string functionReturnValue = null;
            string strOutput = "";
            string strDigit;
            checked
            {
                try
                {
                    int j = 1;
                    int lngLength = Strings.Len(strInput);

                    // VB string functions are 1-based, so the loop runs i from 1 to the length and
                    // Mid takes one character at each position.
                    int i = j;
                    while (i <= lngLength)
                    {
                        strDigit = Conversions.ToString(Strings.AscW(Strings.Mid(strInput, i, 1)));
                        // Each test checks one character code; & and | here evaluate all operands,
                        // and any range match keeps the character.
                        if (Conversions.ToDouble(strDigit) > 47d & Conversions.ToDouble(strDigit) < 58d | Conversions.ToDouble(strDigit) > 64d & Conversions.ToDouble(strDigit) < 91d | Conversions.ToDouble(strDigit) > 96d & Conversions.ToDouble(strDigit) < 123d)
                        {
                            strOutput = strOutput + Conversions.ToString(Strings.Chr(Conversions.ToInteger(strDigit)));
                        }
                        i = (i + 1);
                    }
                }
                catch(Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    functionReturnValue = "";
                    ProjectData.ClearProjectError();
                    return functionReturnValue;
                }
                functionReturnValue = strOutput;
                return functionReturnValue;
            }
        }
    }
}
