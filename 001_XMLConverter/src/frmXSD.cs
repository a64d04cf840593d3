/*
 * Lets the user pick an XSD schema, builds a sample XML document from it and shows that document
 * in a DBTreeView, then saves the tree's data set for the current database and table. On load, a
 * data set saved earlier under GlobModl.TempDir for DatabaseXMLName and GlobModl.tableName is
 * shown if that file can be opened. The XSD button calls SetXSDString, which writes temporary
 * files under GlobModl.TempDir and returns the path of the sample XML, and then loads that path
 * into the tree. Ok writes the data set back only when the tree reports Modified, and frmReturn
 * ends true only when Ok closed the form.
 */
#pragma warning disable 1591

using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using static Microsoft.VisualBasic.CompilerServices.Operators;
using static Microsoft.VisualBasic.CompilerServices.Conversions;
using static Microsoft.VisualBasic.Strings;
using static Microsoft.VisualBasic.FileSystem;
using System.IO;
using System.Data.OleDb;

namespace XMLConverter
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmXSD : global::System.Windows.Forms.Form
    {
        private IContainer components;
        /// <summary>
        /// Result read by the caller after the form closes; it starts true, and FormClosed turns it
        /// false unless Ok was pressed.
        /// </summary>
        public bool frmReturn;
        /// <summary>
        /// Must be set before the form loads, because frmXSD_Load builds StoredXSD_XMLname from it;
        /// left empty, the name becomes TempDir + "__" + tableName + ".xml".
        /// </summary>
        public string DatabaseXMLName;
        public string StoredXSD_XMLname;
        /// <summary>
        /// Set only by btnOk_Click so FormClosed can tell an Ok close from Cancel or the window's
        /// close box.
        /// </summary>
        private bool Ok_Pressed;
        public frmXSD()
        {
            Load += new EventHandler(frmXSD_Load);
            Resize += new EventHandler(frmXSD_Resize);
            FormClosed += new FormClosedEventHandler(frmXSD_FormClosed);
            frmReturn = true;
            DatabaseXMLName = string.Empty;
            // The tree view is created here rather than in InitializeComponent, and is only placed
            // inside Panel1 when the form loads.
            XMLTrVw = new DBTreeView();
            Ok_Pressed = false;
            InitializeComponent();
        }

        private DBTreeView __XMLTrVw;
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void frmXSD_Load(object sender, EventArgs e)
        {
            Panel1.Visible = true;
            // The tree fills Panel1 while its inner DBtrVw is docked to the top with a height
            // copied from the tree; frmXSD_Resize keeps the two heights in step.
            Panel1.Controls.Add(XMLTrVw);
            DataSet storedXSDDataSet;
            XMLTrVw.XSDdescriptor = true;
            XMLTrVw.Dock = DockStyle.Fill;
            XMLTrVw.DBtrVw.Dock = DockStyle.Top;
            XMLTrVw.DBtrVw.Height = XMLTrVw.Height;
            // The tree stays hidden until a data set has been loaded, either from the stored file
            // below or from a chosen XSD.
            XMLTrVw.Visible = false;
            XMLTrVw.BottomPanel.Hide();
            XMLTrVw.DBtrVw.NodeMouseDoubleClick += XMLTrVw_NodeMouseDoubleClick;
            // Path of the data set saved by Ok for this database and table, so reopening the form
            // for the same pair shows the last saved state.
            StoredXSD_XMLname = GlobModl.TempDir + "_" + DatabaseXMLName + "_" + GlobModl.tableName + ".xml";
            try
            {
                // Opening and closing the file at once only tests that it can be opened; if it is
                // missing, FileOpen throws, the catch swallows it, and the tree stays hidden and
                // empty.
                int withBlock = FreeFile();
                FileOpen(withBlock, StoredXSD_XMLname, OpenMode.Input, OpenAccess.Default);
                int[] arguments = new int[] { withBlock };
                FileClose(arguments);
                XMLTrVw.DBtrVw.Nodes.Clear();
                storedXSDDataSet = new DataSet();
                storedXSDDataSet.ReadXml(StoredXSD_XMLname);
                XMLTrVw.DataSet = storedXSDDataSet;
                XMLTrVw.Visible = true;
                XMLTrVw.DBtrVw.Show();
            }
            catch (Exception _ex)
            {
                ProjectData.SetProjectError(_ex);
                Exception ex = _ex;
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Unlike the designer-generated button properties, the setter wires no events; the
        /// double-click handler is attached to DBtrVw in frmXSD_Load instead.
        /// </summary>
        public virtual DBTreeView XMLTrVw
        {
            [DebuggerNonUserCode()]
            get
            {
                return __XMLTrVw;
            }
            [DebuggerNonUserCode()]
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                __XMLTrVw = value;
            }
        }

        private void frmXSD_Resize(object sender, EventArgs e)
        {
            // Leaves 80 pixels below the panel for the button row, which the designer places at y
            // 428 with height 32 in a 470-pixel client area.
            Panel1.Height = unchecked(Height - 80);
            XMLTrVw.DBtrVw.Height = XMLTrVw.Height;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void btnOk_Click(object sender, EventArgs e)
        {
            // Nothing is written unless the tree reports changes, so an untouched stored file
            // keeps its content.
            if (XMLTrVw.Modified)
            {
                try
                {
                    // The old file is deleted first; Kill throws when no file exists, which is
                    // expected on first save and ignored.
                    FileSystem.Kill(StoredXSD_XMLname);
                }
                catch (Exception _ex)
                {
                    ProjectData.SetProjectError(_ex);
                    Exception ex = _ex;
                    ProjectData.ClearProjectError();
                }

                XMLTrVw.DataSet.WriteXml(StoredXSD_XMLname);
            }

            frmReturn = true;
            Ok_Pressed = true;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Runs for every way of closing, so Cancel and the close box both leave frmReturn false.
        /// </summary>
        private void frmXSD_FormClosed(object sender, FormClosedEventArgs e)
        {
            if (!Ok_Pressed)
            {
                frmReturn = false;
            }
        }

        private void btnXSD_Click(object sender, EventArgs e)
        {
            OpenFileDialog ofd;
            DialogResult ofResult;
            string stringXSD;
            DataSet XSDds;
            try
            {
                ofd = new OpenFileDialog();
                ofd.Title = "Open XSD schema file to convert";
                ofd.CheckFileExists = true;
                ofd.Filter = "XSD Files (*.xsd)|*.xsd";
                ofResult = ofd.ShowDialog();
                ofd.Dispose();
                // SetXSDString reads the chosen path from the dialog only after the user confirmed
                // with OK.
                if (ofResult == DialogResult.OK)
                {
                    {
                        var withBlock = ofd;
                        stringXSD = SetXSDString(withBlock.FileName);
                        // An empty result means SetXSDString already reported the problem, so the
                        // tree is left as it was.
                        if (CompareString(stringXSD, string.Empty, false) != 0)
                        {
                            XMLTrVw.DBtrVw.Nodes.Clear();
                            XSDds = new DataSet();
                            // The path returned is a sample XML document, not the schema, so
                            // ReadXml fills the data set with its structure and one placeholder
                            // row per table.
                            XSDds.ReadXml(stringXSD);
                            XMLTrVw.DataSet = XSDds;
                            XMLTrVw.Visible = true;
                            XMLTrVw.DBtrVw.Show();
                        }
                    }
                }
            }
            catch (Exception _ex)
            {
                ProjectData.SetProjectError(_ex);
                Exception ex = _ex;
                _ = MessageBox.Show(ex.Message, "Error");
                ProjectData.ClearProjectError();
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private string SetXSDString(string XSDschema_filename)
        {
            string SetXSDString;
            try
            {
                int withBlock = FreeFile();
                FileOpen(withBlock, XSDschema_filename, OpenMode.Binary, OpenAccess.Default);
                // The buffer is sized to the file length so FileGet in binary mode fills it with
                // the whole file in one read.
                string strXSDschema = new string(' ', (int)FileSystem.FileLen(XSDschema_filename));
                FileGet(withBlock, ref strXSDschema, -1L);
                int[] arguments = new int[] { withBlock };
                FileClose(arguments);
                string newXSD_FilePath = GlobModl.TempDir + "TempXSD.xsd";
                try
                {
                    // Removes a copy left by an earlier call; a missing file makes Kill throw,
                    // which is ignored.
                    FileSystem.Kill(newXSD_FilePath);
                }
                catch (Exception _ex)
                {
                    ProjectData.SetProjectError(_ex);
                    Exception ex = _ex;
                    ProjectData.ClearProjectError();
                }

                FileOpen(withBlock, newXSD_FilePath, OpenMode.Binary, OpenAccess.Default);
                // Only the first 200 characters, where the XML declaration sits, have the encoding
                // relabelled from UTF-16 to UTF-8; the rest is appended untouched. For a
                // 150-character file the whole text is searched and nothing is appended; for 500
                // characters, characters 1 to 200 are searched and 201 to 500 are appended as they
                // are.
                string replacedXSD = Conversions.ToString(Replace(Replace(Mid(strXSDschema, 1, Len(strXSDschema) > 200 ? 200 : Len(strXSDschema)), @" encoding=""utf-16""", @" encoding=""utf-8"""), "UTF-16", "UTF-8") + (Len(strXSDschema) > 200 ? Mid(strXSDschema, 201) : ""));
                FilePut(withBlock, replacedXSD, -1L);
                arguments = new int[] { withBlock };
                FileClose(arguments);
                var XSDds = new DataSet();
                {
                    var withBlock1 = new FileStream(newXSD_FilePath, FileMode.Open, FileAccess.Read);
                    try
                    {
                        try
                        {
                            // If reading from the stream fails, the schema is read a second time
                            // by path; a second failure reaches the outer catch, which closes the
                            // stream, reports the bad schema and returns an empty string.
                            XSDds.ReadXmlSchema(withBlock1);
                        }
                        catch (Exception ex1)
                        {
                            ProjectData.SetProjectError(ex1);
                            Exception ex2 = ex1;
                            XSDds.ReadXmlSchema(newXSD_FilePath);
                            ProjectData.ClearProjectError();
                        }
                    }
                    catch (Exception _ex)
                    {
                        ProjectData.SetProjectError(_ex);
                        Exception ex = _ex;
                        withBlock1.Close();
                        _ = MessageBox.Show("The schema is not correct. " + ex.Message, "XML file is not created", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        ProjectData.ClearProjectError();
                        return string.Empty;
                    }
                    finally
                    {
                        try
                        {
                            withBlock1.Close();
                            withBlock1.Dispose();
                        }
                        catch (Exception _ex)
                        {
                            ProjectData.SetProjectError(_ex);
                            Exception ex = _ex;
                            ProjectData.ClearProjectError();
                        }
                    }
                }

                XSDds.AcceptChanges();
                foreach (DataTable XSDtable in XSDds.Tables)
                {
                    // Adds one row per table so that WriteXml emits an element for every table and
                    // column.
                    DataRow tableRow = XSDtable.NewRow();
                    foreach (DataColumn XSDcolumn in XSDtable.Columns)
                    {
                        try
                        {
                            // Each column gets a placeholder its type can accept: "01/01/01" for
                            // DateTime, else "0"; if that throws, "false" for Boolean, else an
                            // empty string; if that also throws, a Uri. A column refusing all
                            // three keeps its default.
                            tableRow[XSDcolumn] = RuntimeHelpers.GetObjectValue(Interaction.IIf(InStr(XSDcolumn.DataType.ToString(), "DateTime", CompareMethod.Binary) > 0, "01/01/01", "0"));
                        }
                        catch (Exception ex1)
                        {
                            ProjectData.SetProjectError(ex1);
                            Exception ex2 = ex1;
                            try
                            {
                                tableRow[XSDcolumn] = RuntimeHelpers.GetObjectValue(Interaction.IIf(InStr(XSDcolumn.DataType.ToString(), "Boolean", CompareMethod.Binary) > 0, "false", ""));
                            }
                            catch (Exception ex3)
                            {
                                ProjectData.SetProjectError(ex3);
                                Exception ex4 = ex3;
                                try
                                {
                                    tableRow[XSDcolumn] = new Uri("http://example.com");
                                }
                                catch (Exception ex5)
                                {
                                    ProjectData.SetProjectError(ex5);
                                    Exception ex6 = ex5;
                                    ProjectData.ClearProjectError();
                                }

                                ProjectData.ClearProjectError();
                            }

                            ProjectData.ClearProjectError();
                        }
                    }

                    try
                    {
                        // A row that breaks a constraint is skipped, so that table has no sample
                        // element in the output.
                        XSDtable.Rows.Add(tableRow);
                    }
                    catch (Exception ex1)
                    {
                        ProjectData.SetProjectError(ex1);
                        Exception ex2 = ex1;
                        ProjectData.ClearProjectError();
                    }
                }

                XSDds.AcceptChanges();
                string tempXSDFilePath = GlobModl.TempDir + "TempXSD1.xml";
                try
                {
                    FileSystem.Kill(tempXSDFilePath);
                }
                catch (Exception _ex)
                {
                    ProjectData.SetProjectError(_ex);
                    Exception ex = _ex;
                    // Kill also throws when no file matches, so the time-stamped name is used
                    // whenever TempXSD1.xml is absent or cannot be removed; at 14:03:27.1234567
                    // the name becomes TempXSD1403271234567.xml.
                    tempXSDFilePath = GlobModl.TempDir + "TempXSD" + DateAndTime.Now.TimeOfDay.ToString().Replace(":", "").Replace(".", "") + ".xml";
                    ProjectData.ClearProjectError();
                }

                XSDds.WriteXml(tempXSDFilePath);
                FileOpen(withBlock, tempXSDFilePath, OpenMode.Binary, OpenAccess.Default);
                string xsdTxt = new string(' ', (int)FileSystem.FileLen(tempXSDFilePath));
                FileGet(withBlock, ref xsdTxt, -1L);
                arguments = new int[] { withBlock };
                FileClose(arguments);
                try
                {
                    // The file is deleted before being rewritten because binary FilePut does not
                    // truncate, and the edited text is shorter, so the old tail would otherwise
                    // remain at the end.
                    FileSystem.Kill(tempXSDFilePath);
                }
                catch (Exception _ex)
                {
                    ProjectData.SetProjectError(_ex);
                    Exception ex = _ex;
                    ProjectData.ClearProjectError();
                }

                FileOpen(withBlock, tempXSDFilePath, OpenMode.Binary, OpenAccess.Default);
                // The placeholders written above are stripped from element text and attribute
                // values, so the sample shows blank fields. Any element whose text is exactly 0 is
                // cleared as well. The date is written with this machine's offset.
                xsdTxt = xsdTxt.Replace(">0<", "><").Replace(@"""0""", @"""""");
                string placeholderDate = System.Xml.XmlConvert.ToString(new DateTime(2001, 1, 1), System.Xml.XmlDateTimeSerializationMode.Local);
                xsdTxt = xsdTxt.Replace(">" + placeholderDate + "<", "><").Replace(@"""" + placeholderDate + @"""", @"""""");
                FilePut(withBlock, xsdTxt, -1L);
                arguments = new int[] { withBlock };
                FileClose(arguments);
                // The caller receives the cleaned sample file's path, which stays on disk.
                SetXSDString = tempXSDFilePath;
            }
            catch (Exception _ex)
            {
                ProjectData.SetProjectError(_ex);
                Exception ex = _ex;
                _ = MessageBox.Show(ex.Message, "XSD schema is NOT correct!", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                SetXSDString = string.Empty;
                ProjectData.ClearProjectError();
            }

            return SetXSDString;
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            try
            {
                var hs = new HelpSystem();
                // Any failure to open help is ignored, so the form stays usable.
                hs.Activate(12);
            }
            catch (Exception _ex)
            {
                ProjectData.SetProjectError(_ex);
                Exception ex = _ex;
                ProjectData.ClearProjectError();
            }
        }
    }
}
