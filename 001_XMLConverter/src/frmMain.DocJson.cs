/*
 * Handles the data tree's check boxes and two imports: one pulls a text region out of a binary
 * file, cleans it and writes it row by row into a new table of a database copied out of a resource
 * file, and one turns JSON into XML and shows it in a grid. tvwData_AfterCheck cascades a parent
 * node's check state to its children, using the allTablesChecked, allViewsChecked and
 * allSynonymsChecked fields to tell a real change from the echo its own assignments raise. Doc2Mdb
 * runs three guarded stages in order (extract, prepare the database, insert), and each stage
 * reports its own error and returns false. JSON2XML fills dsSource and the Script tab and returns
 * an error text or an empty string.
 */
namespace XMLConverter
{
    using System;
    using System.Data;
    using System.Data.OleDb;
    using System.Drawing;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using System.Xml;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;

    public partial class frmMain : Form
    {
        /// <summary>
        /// Cascades a check state down one level. Each child assignment raises AfterCheck again;
        /// that nested call does nothing, because the matching flag already equals the parent's new
        /// state and a child's own text matches none of the category names. Nothing happens at all
        /// unless GlobModl.MultipleTables is set.
        /// </summary>
        private void tvwData_AfterCheck(object sender, TreeViewEventArgs e)
        {
            // The status text is cleared on every check change, even when MultipleTables is off.
            this.lblStatus.Text = string.Empty;
            this.StatusStrip1.Refresh();

            try
            {
                if (!GlobModl.MultipleTables)
                    return;
                // The single & does not short-circuit, so Nodes[0] is read even when fType is 5 or
                // more; an empty tree throws there and the catch swallows it. For fType below 5
                // the root node alone drives the cascade, and only when its state differs from
                // allTablesChecked.
                if (GlobModl.fType < 5 & (this.tvwData.Nodes[0].Checked && !this.allTablesChecked || !this.tvwData.Nodes[0].Checked && this.allTablesChecked))
                {
                    this.allTablesChecked = this.tvwData.Nodes[0].Checked;
                    foreach (TreeNode index in this.tvwData.Nodes[0].Nodes)
                    {
                        index.Checked = this.allTablesChecked;
                        // The first child is left unchecked whatever the root's state, so checking
                        // the root selects every table but that one.
                        if (index.Index == 0)
                            index.Checked = false;
                    }
                }
                else
                {
                    // For other file types the node that changed is matched by its exact,
                    // case-sensitive text, and each category node cascades only to its own
                    // children.
                    if (Operators.CompareString(e.Node.Text, "Tables", false) == 0 && (e.Node.Checked && !this.allTablesChecked || !e.Node.Checked && this.allTablesChecked))
                    {
                        this.allTablesChecked = e.Node.Checked;
                        foreach (TreeNode index1 in e.Node.Nodes)
                            index1.Checked = this.allTablesChecked;
                    }
                    if (Operators.CompareString(e.Node.Text, "Views", false) == 0 && (e.Node.Checked && !this.allViewsChecked || !e.Node.Checked && this.allViewsChecked))
                    {
                        this.allViewsChecked = e.Node.Checked;
                        foreach (TreeNode index in e.Node.Nodes)
                            index.Checked = this.allViewsChecked;
                    }
                    if (Operators.CompareString(e.Node.Text, "Synonyms", false) == 0 && (e.Node.Checked && !this.allSynonymsChecked || !e.Node.Checked && this.allSynonymsChecked))
                    {
                        this.allSynonymsChecked = e.Node.Checked;
                        foreach (TreeNode index in e.Node.Nodes)
                            index.Checked = this.allSynonymsChecked;
                    }
                    // SQLViews shares allViewsChecked with Views. For example, after Views is
                    // checked the flag is true, so checking SQLViews next fails both conditions
                    // and its children are not checked.
                    if (Operators.CompareString(e.Node.Text, "SQLViews", false) == 0 && (e.Node.Checked && !this.allViewsChecked || !e.Node.Checked && this.allViewsChecked))
                    {
                        this.allViewsChecked = e.Node.Checked;
                        foreach (TreeNode index in e.Node.Nodes)
                            index.Checked = this.allViewsChecked;
                    }
                }
            }
            catch (Exception ex)
            {
                // The failure is only set in and cleared from the VB Err object, so the tree stays
                // as it is and no message appears.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Returns true only when all three stages finish: text is extracted from the file at
        /// GlobModl.strPath, a database file is written to GlobModl.TempDir from a resource file in
        /// GlobModl.AppPath, and a table is created and filled. The table name is strFname without
        /// its extension, passed through RightFieldName.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool Doc2Mdb()
        {
            string TabName = this.strFname;
            // InStrRev finds the last dot, so "report.v2.doc" becomes "report.v2"; a name with no
            // dot stays whole.
            long pos = Strings.InStrRev(TabName, ".", -1, CompareMethod.Binary);
            if (pos > 0L)
                TabName = Strings.Left(TabName, checked((int)(pos - 1L)));
            TabName = this.RightFieldName(TabName);

            string buffer;
            string line;
            long fileLength;
            long length;
            try
            {
                // fileLength is kept for the insert loop, which also stops once its position
                // passes this length.
                fileLength = FileSystem.FileLen(GlobModl.strPath);
                if (fileLength == 0L)
                {
                    MessageBox.Show(GlobModl.strPath + ᙵ.រᙅ, ᙵ.យᙅ, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return false;
                }

                // FileGet on a string reads as many bytes as the string is long, so a buffer of
                // spaces sized to the file takes in the whole file.
                buffer = new string(' ', checked((int)FileSystem.FileLen(GlobModl.strPath)));
                int fileNum = FileSystem.FreeFile();
                FileSystem.FileOpen(fileNum, GlobModl.strPath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
                FileSystem.FileGet(fileNum, ref buffer, -1L, false);
                FileSystem.FileClose(fileNum);

                // The text region is found by byte markers. When this marker, which ends in 92 NUL
                // characters, is present, the text starts 95 characters after the marker's first
                // character and runs up to, not including, the composed end marker.
                pos = Strings.InStr(buffer, ᙵ.ឞᙅ + Conversions.ToString(Strings.Chr(148)) + ᙵ.ហᙅ + new string('\0', 92), CompareMethod.Binary);
                if (pos > 0L)
                {
                    pos = checked(pos + 95L);
                    string rest = Strings.Mid(buffer, checked((int)pos));
                    string endMarker = string.Concat(new string[]
                    {
                        ᙵ.អᙅ,
                        Conversions.ToString(Strings.Chr(161)),
                        ᙵ.ឤᙅ,
                        Conversions.ToString(Strings.Chr(164)),
                        Conversions.ToString(Strings.Chr(208)),
                        "/",
                        Conversions.ToString(Strings.Chr(165)),
                        Conversions.ToString(Strings.Chr(224)),
                        "=",
                        Conversions.ToString(Strings.Chr(166))
                    });
                    // A missing end marker gives -1 and one right at the start gives 0; either way
                    // the method returns false.
                    length = checked(Strings.InStr(rest, endMarker, CompareMethod.Binary) - 1);
                    if (length <= 0L)
                        return false;
                }
                else
                {
                    // The fallback tries a second marker, which puts the start 6 characters on,
                    // then a third, which puts it 806 on; with neither, the method returns false.
                    pos = Strings.InStr(buffer, ᙵ.ឨᙅ + Conversions.ToString(Strings.Chr(217)) + ᙵ.ឪᙅ, CompareMethod.Binary);
                    if (pos == 0L)
                    {
                        pos = Strings.InStr(buffer, ᙵ.ឬᙅ, CompareMethod.Binary);
                        if (pos == 0L)
                            return false;
                        pos = checked(pos + 806L);
                    }
                    else
                    {
                        pos = checked(pos + 6L);
                    }

                    // The end is the first of these markers, each prefixed by 30 NULs, tried in
                    // this order. Unlike the primary branch, length here is the marker's 1-based
                    // offset, so the Mid below also keeps the marker's first NUL.
                    string[] endMarkers = new string[] { ᙵ.ឦᙅ, ᙵ.ឮᙅ, ᙵ.ឰᙅ, ᙵ.ឲᙅ, ᙵ.aej };
                    length = 0L;
                    foreach (string endMarker in endMarkers)
                    {
                        string marker = new string('\0', 30) + endMarker;
                        length = Strings.InStr(Strings.Mid(buffer, checked((int)pos)), marker, CompareMethod.Binary);
                        if (length != 0L)
                            break;
                    }
                    if (length == 0L)
                        return false;
                }

                // The cut region has one sequence removed and another replaced, and a closing
                // string is appended when it does not already end in a given character.
                buffer = Strings.Replace(Strings.Replace(Strings.Mid(buffer, checked((int)pos), checked((int)length)), ᙵ.ael, "", 1, -1, CompareMethod.Binary), ᙵ.aen, ᙵ.aep, 1, -1, CompareMethod.Binary);
                if (Operators.CompareString(Strings.Right(buffer, 1), ᙵ.aer, false) != 0)
                    buffer = buffer + ᙵ.aet;

                // Single quotes are replaced before any SQL is built, since each line is later
                // placed between quotes in an INSERT statement.
                line = Strings.Replace(buffer, "'", ᙵ.aev, 1, -1, CompareMethod.Binary);
                line = Strings.Replace(line, Conversions.ToString(Strings.Chr(146)), ᙵ.aex, 1, -1, CompareMethod.Binary);
                line = Strings.Replace(line, Conversions.ToString(Strings.Chr(160)) + ᙵ.aez, "", 1, -1, CompareMethod.Binary);
                line = Strings.Replace(line, ᙵ.afb, "", 1, -1, CompareMethod.Binary);
                line = Strings.Replace(line, ᙵ.afc, ᙵ.afe, 1, -1, CompareMethod.Binary);
                line = Strings.Replace(line, ᙵ.afg, "", 1, -1, CompareMethod.Binary);
                line = Strings.Replace(line, ᙵ.afi, ᙵ.afk, 1, -1, CompareMethod.Binary);
                line = Strings.Replace(line, ᙵ.afm, "", 1, -1, CompareMethod.Binary);
                // The ASCII group separator character is dropped.
                line = Strings.Replace(line, "\u001D", "", 1, -1, CompareMethod.Binary);
                if (Strings.Len(line) > 0)
                {
                    // Asc of the first two characters is compared as text with two codes; only
                    // when both match are those two characters replaced by a fixed prefix.
                    if (Operators.CompareString(Conversions.ToString(Strings.Asc(Strings.Mid(line, 1, 1))), ᙵ.afo, false) == 0)
                    {
                        if (Operators.CompareString(Conversions.ToString(Strings.Asc(Strings.Mid(line, 2, 1))), ᙵ.afq, false) == 0)
                            line = ᙵ.afs + Strings.Mid(line, 3);
                    }
                }

                // A second pass of replacements; several single characters become "-" or "*", and
                // Chr(160) is dropped entirely.
                buffer = Strings.Replace(line, ᙵ.afu, "", 1, -1, CompareMethod.Binary);
                buffer = Strings.Replace(buffer, Conversions.ToString(Strings.Chr(150)), "-", 1, -1, CompareMethod.Binary);
                buffer = Strings.Replace(buffer, Conversions.ToString(Strings.Chr(183)) + Conversions.ToString(Strings.Chr(240)), "*", 1, -1, CompareMethod.Binary);
                buffer = Strings.Replace(buffer, Conversions.ToString(Strings.Chr(133)), ᙵ.afw, 1, -1, CompareMethod.Binary);
                buffer = Strings.Replace(buffer, Conversions.ToString(Strings.Chr(160)), "", 1, -1, CompareMethod.Binary);
                buffer = Strings.Replace(buffer, ᙵ.afy, "", 1, -1, CompareMethod.Binary);
                buffer = Strings.Replace(buffer, Conversions.ToString(Strings.Chr(151)), "-", 1, -1, CompareMethod.Binary);
                buffer = Strings.Replace(buffer, Conversions.ToString(Strings.Chr(147)), ᙵ.aga, 1, -1, CompareMethod.Binary);
                buffer = Strings.Replace(buffer, Conversions.ToString(Strings.Chr(148)), ᙵ.agc, 1, -1, CompareMethod.Binary);
            }
            catch (Exception ex)
            {
                // A failure while reading or cleaning is shown and ends the method with false
                // before any database work starts.
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, ᙵ.agd);
                ProjectData.ClearProjectError();
                return false;
            }

            try
            {
                this.Refresh();
                ShowProgress(20, ᙵ.agf);
                // When this file exists in TempDir, ADOAccess and ADODataBase are closed and
                // disposed and a TempDir file is deleted, in separate try blocks, so a failure in
                // one (such as a connection never created) does not stop the deletion.
                FileInfo tempFile = new FileInfo(GlobModl.TempDir + ᙵ.agh);
                if (tempFile.Exists)
                {
                    try
                    {
                        this.ADOAccess.Close();
                        this.ADOAccess.Dispose();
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
                        FileSystem.Kill(GlobModl.TempDir + ᙵ.agj);
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        ProjectData.ClearProjectError();
                    }
                }

                // Without this file in AppPath the method stops with false.
                FileInfo templateFile = new FileInfo(GlobModl.AppPath + ᙵ.agl);
                if (!templateFile.Exists)
                {
                    MessageBox.Show(ᙵ.agn, ᙵ.agp, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return false;
                }

                int fileNum = FileSystem.FreeFile();
                // The database is carried inside a resource file: the content from a start marker
                // plus 10 characters up to a closing marker is cut out and written to TempDir in
                // binary mode. The same file number is reused once the first file is closed.
                FileSystem.FileOpen(fileNum, GlobModl.AppPath + ᙵ.ᠾᙅ, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
                string resource = new string(' ', checked((int)FileSystem.FileLen(GlobModl.AppPath + ᙵ.agu)));
                FileSystem.FileGet(fileNum, ref resource, -1L, false);
                FileSystem.FileClose(fileNum);
                pos = Strings.InStr(resource, ᙵ.agw, CompareMethod.Binary);
                string database = Strings.Mid(resource, checked((int)(pos + 10L)), checked((int)(Strings.InStr(resource, ᙵ.agy, CompareMethod.Binary) - pos - 10L)));
                FileSystem.FileOpen(fileNum, GlobModl.TempDir + ᙵ.agz, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
                FileSystem.FilePut(fileNum, database, -1L, false);
                FileSystem.FileClose(fileNum);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, ᙵ.ahb);
                ProjectData.ClearProjectError();
                return false;
            }

            try
            {
                this.Refresh();
                ShowProgress(30, ᙵ.ahd);
                // A new connection to the TempDir database serves this stage alone; ADOAccess and
                // ADODataBase are not reopened here.
                OleDbConnection connection = new OleDbConnection(ᙵ.ahf + GlobModl.TempDir + ᙵ.ᠠᙅ);
                connection.Open();
                this.Refresh();
                ShowProgress(50, ᙵ.ᠢᙅ);

                // The table is created under the cleaned file name; if that fails, the connection
                // is closed and the method returns false.
                string sql = "Create table " + TabName + ᙵ.ᠤᙅ + TabName + ᙵ.ᠦᙅ;
                try
                {
                    OleDbCommand command = new OleDbCommand(sql, connection);
                    command.ExecuteNonQuery();
                    command.Cancel();
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    connection.Close();
                    MessageBox.Show(ex.Message, ᙵ.ᠨᙅ);
                    ProjectData.ClearProjectError();
                    return false;
                }

                // Walks the buffer segment by segment: each segment runs from pos up to the next
                // separator, and pos then moves one character past the separator's first
                // character. The walk ends when no separator is left, so text after the last one
                // is not inserted, or when pos passes the original file length.
                pos = 1L;
                while (true)
                {
                    length = Strings.InStr(Strings.Mid(buffer, checked((int)pos)), ᙵ.ᠪᙅ, CompareMethod.Binary);
                    if (length == 0L)
                        break;
                    if (checked(pos + 1L) > fileLength)
                        break;

                    line = Strings.Replace(Strings.Mid(buffer, checked((int)pos), checked((int)(length - 1L))), ᙵ.ᠬᙅ, "", 1, -1, CompareMethod.Binary);
                    // The part from the first start marker through the end marker's first
                    // character is cut out and a further sequence removed; when the end marker is
                    // missing or comes first, the line is kept.
                    long start = Strings.InStr(line, ᙵ.ᠮᙅ, CompareMethod.Binary);
                    if (start > 0L)
                    {
                        long end = Strings.InStr(line, ᙵ.ᠰᙅ, CompareMethod.Binary);
                        if (end > start)
                            line = Strings.Replace(Strings.Mid(line, 1, checked((int)(start - 1L))) + Strings.Mid(line, checked((int)(end + 1L))), ᙵ.ᠲᙅ, "", 1, -1, CompareMethod.Binary);
                    }

                    long lineLength = Strings.Len(line);
                    // A line no longer than WordWdth becomes one row; a longer line is split into
                    // several rows, each its own INSERT, in order.
                    if (lineLength <= GlobModl.WordWdth)
                    {
                        sql = ᙵ.ᡂᙅ + TabName + ᙵ.ᡄᙅ + line + ᙵ.ᡆᙅ;
                        try
                        {
                            OleDbCommand command = new OleDbCommand(sql, connection);
                            command.ExecuteNonQuery();
                            command.Cancel();
                        }
                        catch (Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            connection.Close();
                            MessageBox.Show(ex.Message, "Error");
                            ProjectData.ClearProjectError();
                            return false;
                        }
                    }
                    else
                    {
                        long chunkStart = 1L;
                        long chunkLength = GlobModl.WordWdth;
                        while (chunkStart <= lineLength)
                        {
                            chunkLength = GlobModl.WordWdth;
                            // A chunk keeps the full WordWdth when it ends on a space or the next
                            // character is a space; otherwise it is cut back to its last space,
                            // unless there is none or it lies below half of WordWdth. With
                            // WordWdth 10 and "aaaaaaa bbbbbb", the last space is at 8, not below
                            // 5, so "aaaaaaa " is inserted; from 9, "bbbbbb" has no space and
                            // takes the rest.
                            if (!(Operators.CompareString(Strings.Right(Strings.Mid(line, checked((int)chunkStart), checked((int)chunkLength)), 1), " ", false) == 0 | Operators.CompareString(Strings.Mid(line, checked((int)(chunkStart + chunkLength)), 1), " ", false) == 0))
                            {
                                chunkLength = Strings.InStrRev(Strings.Mid(line, checked((int)chunkStart), checked((int)chunkLength)), " ", -1, CompareMethod.Binary);
                                // Math.Round uses banker's rounding, so a WordWdth of 5 gives a
                                // half of 2 and a WordWdth of 7 a half of 4.
                                if (chunkLength == 0L | chunkLength < checked((int)Math.Round(GlobModl.WordWdth / 2d)))
                                    chunkLength = GlobModl.WordWdth;
                            }

                            sql = "Insert into " + TabName + " values ('" + Strings.Mid(line, checked((int)chunkStart), checked((int)chunkLength)) + "')";
                            try
                            {
                                OleDbCommand command = new OleDbCommand(sql, connection);
                                command.ExecuteNonQuery();
                                command.Cancel();
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                connection.Close();
                                MessageBox.Show(ex.Message, "Error");
                                ProjectData.ClearProjectError();
                                return false;
                            }
                            // The next chunk starts right after this one, so a cut-back chunk
                            // keeps its trailing space and the following chunk begins with the
                            // next word.
                            chunkStart = checked(chunkStart + chunkLength);
                        }
                    }
                    pos = checked(pos + length);
                }
                connection.Close();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, "Error");
                ProjectData.ClearProjectError();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns an empty string on success or the exception message on any failure. With
        /// validate set, the JSON comes from the Script box instead of the file at
        /// GlobModl.strPath.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public string JSON2XML(bool validate = false)
        {
            string JSON2XML;
            try
            {
                string buffer;
                if (validate)
                {
                    buffer = this.rchScript.Text;
                }
                else
                {
                    // Space sized to the file makes FileGet read the whole file into the string.
                    buffer = Strings.Space(checked((int)FileSystem.FileLen(GlobModl.strPath)));
                    int num1 = FileSystem.FreeFile();
                    FileSystem.FileOpen(num1, GlobModl.strPath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
                    FileSystem.FileGet(num1, ref buffer, -1L, false);
                    int[] numArray = new int[1];
                    numArray[0] = num1;
                    FileSystem.FileClose(numArray);
                }
                this.Refresh();
                // Newtonsoft.Json wraps the converted JSON in a root element named strFname, and
                // its OuterXml is read back as an element fragment.
                XmlNode xmlNode = Newtonsoft.Json.JsonConvert.DeserializeXmlNode(buffer, this.strFname);
                XmlTextReader xmlReader = new XmlTextReader(xmlNode.OuterXml, XmlNodeType.Element, null);
                // With XmlResolver null, the reader resolves no external resources while the
                // DataSet reads it.
                xmlReader.XmlResolver = null;
                this.dsSource = new DataSet();
                this.dsSource.ReadXml(xmlReader);
                GlobModl.tableName = null;
                // The DataGridView and its navigator are hidden and undocked, so the DataGrid can
                // fill the pane and show the DataSet's related tables; Expand(0) opens the first
                // row's child relations.
                this.DataGridView1.Visible = false;
                this.BindingNavigator1.Visible = false;
                this.DataGridView1.Dock = DockStyle.None;
                DataGrid dataGrid1 = this.DataGrid1;
                dataGrid1.Dock = DockStyle.Fill;
                dataGrid1.PreferredRowHeight = 30;
                dataGrid1.Visible = true;
                dataGrid1.TableStyles.Clear();
                dataGrid1.DataSource = this.dsSource;
                dataGrid1.Refresh();
                dataGrid1.BackgroundColor = Color.Lavender;
                dataGrid1.CaptionBackColor = Color.SlateBlue;
                dataGrid1.CaptionForeColor = Color.LemonChiffon;
                dataGrid1.ParentRowsBackColor = Color.Lavender;
                dataGrid1.ParentRowsForeColor = Color.SlateBlue;
                dataGrid1.BackColor = Color.White;
                dataGrid1.ForeColor = Color.DarkSlateBlue;
                dataGrid1.GridLineColor = Color.MediumSlateBlue;
                dataGrid1.HeaderBackColor = Color.Lavender;
                dataGrid1.HeaderForeColor = Color.MediumSlateBlue;
                dataGrid1.AlternatingBackColor = Color.LightGray;
                dataGrid1.Expand(0);
                dataGrid1 = null;
                // TabPage2 is added back if it is not in the tab control; the Script tab then
                // shows the JSON with a Check button.
                if (!this.TabControl1.Controls.Contains(this.TabPage2))
                    this.TabControl1.Controls.Add(this.TabPage2);
                this.TabControl1.SelectedTab = this.TabPage2;
                this.pnlScript.Visible = true;
                this.btnScript.Visible = true;
                this.btnScript.Text = "Check";
                this.lblScript.Text = "";
                this.rchScript.Text = buffer;
                // The text box leaves 23 pixels of the panel free, as the other Script views set
                // it.
                checked { this.rchScript.Height = this.pnlScript.Height + -23; }
                this.rchScript.Focus();
                JSON2XML = string.Empty;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception processError = ex;
                JSON2XML = processError.Message;
                ProjectData.ClearProjectError();
            }
            return JSON2XML;
        }
    }
}
