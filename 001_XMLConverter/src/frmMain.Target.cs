/*
 * Builds the preview, save and browser steps for generated output and the checks on which tables
 * and sub-tags take part. The Create handlers first set targetExt and then call a generator;
 * targetExt then drives the save-dialog filter, the suggested file name and the temp file
 * extension. ShowInBrowser and SaveTarget both require a generated preview in XMLVw, except that
 * SaveTarget skips this for fType 8. Both show frmRegister instead of doing their work when
 * GlobModl.bConsoleAppExprd is set. CollectCheckedTables and HasSubTagData read the tree view and
 * a level-ordered description of nested tags that the generators rely on.
 */
namespace XMLConverter
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Collections;
    using System.Data;
    using System.Diagnostics;
    using System.Drawing;
    using System.IO;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using System.Xml;

    public partial class frmMain : Form
    {
        // Methods
        private void ShowInBrowser()
        {
            // The status text is cleared and the strip repainted at once, so the old text does not
            // stay on screen while the following work runs on the UI thread.
            this.lblStatus.Text = string.Empty;
            this.StatusStrip1.Refresh();
            // A hidden XMLVw means nothing has been generated yet, so the user only gets a
            // message.
            if (!this.XMLVw.Visible)
            {
                MessageBox.Show(ᙵ.ᢂᙃ, "XML Converter", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else
            {
                // When this flag is set, frmRegister is shown modally and disposed, and nothing is
                // opened.
                if (GlobModl.bConsoleAppExprd)
                {
                    frmRegister register = new frmRegister {
                        curAppName = "XML Converter",
                        frmNumber = ᙵ.ᢄᙃ,
                        frmHeight = 0x400
                    };
                    register.ShowDialog();
                    register.Dispose();
                }
                else
                {
                    try
                    {
                        if (this.targetExt != null)
                        {
                            // The path is TempDir followed by "Temp." and the extension, so an xsd
                            // target becomes TempDir plus "Temp.xsd".
                            string path = GlobModl.TempDir + "Temp." + this.targetExt;
                            // The view is written only over a temp file that already exists; if
                            // there is none, nothing is saved or opened and no message appears.
                            if (File.Exists(path))
                            {
                                this.XMLVw.Save(path);
                                Process.Start("file:///" + path);
                            }
                        }
                    }
                    catch (Exception exception1)
                    {
                        ProjectData.SetProjectError(exception1);
                        // The message names the extension in upper case, for example "XSD".
                        MessageBox.Show(exception1.Message + ("\nCannot show " + Strings.UCase(this.targetExt) + " file by using your browser"), ᙵ.vo);
                        ProjectData.ClearProjectError();
                    }
                }
            }
        }

        private void SaveTarget()
        {
            // For fType 8 the target is always XML. Dots in strFname become underscores, so "a.b" gives
            // "a_b.xml". The preview and table-name checks below are skipped in this case.
            if (GlobModl.fType == 8)
            {
                this.targetExt = "xml";
                this.dlgSave.FileName = Strings.Replace(this.strFname, ".", "_", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary) + "." + this.targetExt;
            }
            else
            {
                // The other types need a visible preview, a known table name and an extension; if
                // any one is missing, the method returns with no dialog and no message.
                if (!this.XMLVw.Visible || (GlobModl.tableName == null) || (this.targetExt == null))
                {
                    return;
                }
                // For example, tableName "Orders" and targetExt "xsd" suggest "Orders.xsd".
                this.dlgSave.FileName = GlobModl.tableName + "." + this.targetExt;
            }
            if (GlobModl.bConsoleAppExprd)
            {
                // This is the same registration gate as in ShowInBrowser.
                frmRegister register1 = new frmRegister();
                frmRegister register = register1;
                register.curAppName = "XML Converter";
                register.frmNumber = "48572";
                register.frmHeight = 0x400;
                register.ShowDialog();
                register.Dispose();
                register = null;
            }
            else
            {
                try
                {
                    // The status is set and repainted before the modal dialog blocks the UI
                    // thread.
                    this.lblStatus.Text = "Save target file by dialog";
                    this.StatusStrip1.Refresh();
                    this.dlgSave.Title = "Save Data Target";
                    // The filter is chosen by a case-sensitive comparison of the extension; any
                    // other extension leaves the previous Filter unchanged.
                    if (Operators.CompareString(this.targetExt, "dtd", false) == 0)
                    {
                        this.dlgSave.Filter = "Document type definition(*.dtd)|*." + this.targetExt;
                    }
                    else if (Operators.CompareString(this.targetExt, "xsd", false) == 0)
                    {
                        this.dlgSave.Filter = "XML Schema Definition(*.xsd)|*." + this.targetExt;
                    }
                    else if (Operators.CompareString(this.targetExt, "xml", false) == 0)
                    {
                        this.dlgSave.Filter = "XML Documets(*.xml)|*." + this.targetExt;
                    }
                    this.dlgSave.ShowDialog();
                }
                catch (Exception exception1)
                {
                    ProjectData.SetProjectError(exception1);
                    Exception exception = exception1;
                    MessageBox.Show(exception.Message + "\nFile cannot be saved!", "Error");
                    ProjectData.ClearProjectError();
                }
                // The status is cleared after the dialog closes, also when an error was shown.
                this.lblStatus.Text = string.Empty;
                this.StatusStrip1.Refresh();
            }
        }

        private void OpenItem_Click(object sender, EventArgs e)
        {
            this.Load_Data("");
        }

        private void ProcessItem_Click(object sender, EventArgs e)
        {
            this.OpenDatabase(false);
        }

        private void SaveTargetItem_Click(object sender, EventArgs e)
        {
            this.SaveTarget();
        }

        /// <summary>
        /// targetExt must be set before generating, because the save and browser paths use it as the
        /// file extension.
        /// </summary>
        private void CreateDtdItem_Click(object sender, EventArgs e)
        {
            this.targetExt = "dtd";
            this.CreateDtd();
            // When hiddenPane is 2, PerformClick raises btnSourceTarget's Click handler as if the
            // user had pressed it, after the output has been generated.
            if (this.hiddenPane == 2)
            {
                this.btnSourceTarget.PerformClick();
            }
        }

        private void CreateXsdItem_Click(object sender, EventArgs e)
        {
            this.targetExt = "xsd";
            this.CreateXsdSchema();
            if (this.hiddenPane == 2)
            {
                this.btnSourceTarget.PerformClick();
            }
        }

        private void CreateXmlItem_Click(object sender, EventArgs e)
        {
            // All three Create handlers keep the same order: extension first, then generation,
            // then the pane toggle.
            this.targetExt = "xml";
            this.CreateXml();
            if (this.hiddenPane == 2)
            {
                this.btnSourceTarget.PerformClick();
            }
        }

        private void ShowInBrowserItem_Click(object sender, EventArgs e)
        {
            this.ShowInBrowser();
        }

        private void ShowWelcomeItem_Click(object sender, EventArgs e)
        {
            // Copies the menu item's Checked value, as it is at the time of the click, into the
            // global setting.
            GlobModl.ShowWelcome = this.ToolStripMenuItem28.Checked;
        }

        /// <summary>
        /// Decides whether the group of description rows named tagName has any non-empty value in
        /// dataRow. Each row gives a nesting level (Lvl), a tag name (SubTagName) and the dataRow
        /// column it maps to (ColumnName), and the rows are walked in order.
        /// </summary>
        private bool HasSubTagData(DataRowCollection rows, string tagName, DataRow dataRow)
        {
            bool flag;
            try
            {
                IEnumerator enumerator = null;
                bool flag2 = false;
                bool flag3 = false;
                // num is the first row's level, num2 is the level of the current group, and str is
                // the tag name at that level. An empty collection throws here, and the catch
                // returns true.
                int num = LevelOf(Conversions.ToString(rows[0]["Lvl"]));
                int num2 = num;
                // An empty SubTagName gives "SubTag" plus the level, so level 3 gives "SubTag3".
                // Otherwise $ and ' are removed, & becomes " AND ", # becomes "No" and @ becomes "
                // at ", and then XmlConvert.EncodeName escapes what is still invalid, so "R&D"
                // becomes "R_x0020_AND_x0020_D".
                string str = Operators.CompareString(rows[0]["SubTagName"].ToString(), string.Empty, false) == 0 ? ("SubTag" + Conversions.ToString(num)) : XmlConvert.EncodeName(Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(rows[0]["SubTagName"].ToString(), "$", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), "'", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), "&", " AND ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), "#", "No", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), "@", " at ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary));
                try
                {
                    enumerator = rows.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        DataRow current = (DataRow) enumerator.Current;
                        int num3 = LevelOf(Conversions.ToString(current["Lvl"]));
                        // The row's tag name is held in the form's own Tag property, which
                        // replaces whatever that property held before.
                        this.Tag = (Operators.CompareString(current["SubTagName"].ToString(), string.Empty, false) == 0) ? ("SubTag" + Conversions.ToString(num3)) : XmlConvert.EncodeName(Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(current["SubTagName"].ToString(), "$", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), "'", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), "&", " AND ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), "#", "No", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), "@", " at ", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary));
                        // A deeper row named tagName starts or deepens the match, and its level
                        // and name become the new reference.
                        if (Conversions.ToBoolean(Operators.AndObject(num3 > num2, Operators.CompareObjectEqual(tagName, this.Tag, false))))
                        {
                            flag3 = true;
                            num2 = num3;
                            str = Conversions.ToString(this.Tag);
                        }
                        else if (Conversions.ToBoolean(Operators.AndObject(num3 > num2, Operators.CompareObjectNotEqual(tagName, this.Tag, false))))
                        {
                            // A deeper row with another name is skipped before the match is found
                            // and ends the search after it.
                            if (!flag3)
                            {
                                continue;
                            }
                            break;
                        }
                        // Once a match exists, a shallower row, or a row at the same level with a
                        // different name, ends the group.
                        if (num3 < num2)
                        {
                            if (flag3)
                            {
                                break;
                            }
                        }
                        else if (Conversions.ToBoolean(Operators.AndObject(num3 == num2, Operators.CompareObjectNotEqual(str, this.Tag, false))) && flag3)
                        {
                            break;
                        }
                        // Inside the group, the first row whose ColumnName cell in dataRow is
                        // neither DBNull nor empty text makes the result true; dataRow is read
                        // late-bound through its Item indexer. Example with tagName "Addr" and
                        // rows Root(1), Addr(2, Street), Addr(2, City), Next(1): row 1 starts the
                        // match and checks Street, row 2 checks City, and row 3 is shallower and
                        // stops the loop.
                        if (flag3 && (!Information.IsDBNull(NewLateBinding.LateGet(dataRow, null, "Item", new object[] { RuntimeHelpers.GetObjectValue(current["ColumnName"]) }, null, null, null)) && (Operators.CompareString(NewLateBinding.LateGet(dataRow, null, "Item", new object[] { RuntimeHelpers.GetObjectValue(current["ColumnName"]) }, null, null, null).ToString(), string.Empty, false) != 0)))
                        {
                            flag2 = true;
                            break;
                        }
                    }
                }
                finally
                {
                    if (enumerator is IDisposable)
                    {
                        (enumerator as IDisposable).Dispose();
                    }
                }
                flag = flag2;
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                // Any exception, including one from an empty rows, is treated as if data were
                // present.
                flag = true;
                ProjectData.ClearProjectError();
            }
            return flag;
        }

        /// <summary>
        /// Fills selectedTables with the names of checked nodes and returns their count. Slots past the
        /// count stay null.
        /// </summary>
        private int CollectCheckedTables()
        {
            IEnumerator enumerator = null;
            IEnumerator enumerator2 = null;
            IEnumerator enumerator3 = null;
            int num2 = 0;
            // selectedTables has sourceTableCount + 1 slots, so more checked nodes than that would
            // throw.
            this.selectedTables = new string[(this.sourceTableCount + 1)];
            // For fType below 5, the tables are direct children of the root node, and the child at
            // index 0 is never collected.
            if (GlobModl.fType < 5)
            {
                try
                {
                    enumerator = this.tvwData.Nodes[0].Nodes.GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        TreeNode current = (TreeNode) enumerator.Current;
                        if ((current.Index > 0) && current.Checked)
                        {
                            this.selectedTables[num2] = current.Text;
                            num2++;
                        }
                    }
                }
                finally
                {
                    if (enumerator is IDisposable)
                    {
                        (enumerator as IDisposable).Dispose();
                    }
                }
                return num2;
            }
            try
            {
                enumerator2 = this.tvwData.Nodes[0].Nodes.GetEnumerator();
                while (enumerator2.MoveNext())
                {
                    TreeNode node2 = (TreeNode) enumerator2.Current;
                    // Otherwise the tables sit one level deeper, under category nodes with exactly
                    // these four texts (case-sensitive), and checked nodes under other categories
                    // are ignored.
                    if ((((Operators.CompareString(node2.Text, "Tables", false) == 0) | (Operators.CompareString(node2.Text, "Views", false) == 0)) | (Operators.CompareString(node2.Text, "Synonyms", false) == 0)) | (Operators.CompareString(node2.Text, "SQLViews", false) == 0))
                    {
                        int index = node2.Index;
                        try
                        {
                            enumerator3 = this.tvwData.Nodes[0].Nodes[index].Nodes.GetEnumerator();
                            while (enumerator3.MoveNext())
                            {
                                TreeNode node = (TreeNode) enumerator3.Current;
                                if (node.Checked)
                                {
                                    this.selectedTables[num2] = node.Text;
                                    num2++;
                                }
                            }
                        }
                        finally
                        {
                            if (enumerator3 is IDisposable)
                            {
                                (enumerator3 as IDisposable).Dispose();
                            }
                        }
                    }
                }
            }
            finally
            {
                if (enumerator2 is IDisposable)
                {
                    (enumerator2 as IDisposable).Dispose();
                }
            }
            return num2;
        }

        private void CreateXsdSchema()
        {
            // A negative count from OutputTableCount ends the method before any progress controls
            // appear.
            int num = this.OutputTableCount();
            if (num < 0)
            {
                return;
            }
            try
            {
                this.prgrBar.Visible = true;
                this.lblPrg.Visible = true;
                this.Refresh();
                this.ShowProgress(10, "Create XSD schema");
                string xmlFileText = string.Empty;
                if (GlobModl.MultipleTables)
                {
                    // The checked tables, named as in the XML (Excel's $ and ' dropped).
                    DataSet set = new DataSet();
                    foreach (DataTable table in this.CheckedTables(num))
                    {
                        // A clone is added because a DataTable that already belongs to one DataSet
                        // cannot be added to another.
                        set.Tables.Add(table.Clone());
                        set.Tables[set.Tables.Count - 1].TableName = GlobModl.fType == 2 ? XmlTableName(table.TableName) : table.TableName;
                    }
                    xmlFileText = set.GetXmlSchema();
                }
                else
                {
                    DataSet set1 = new DataSet();
                    try
                    {
                        // Clone copies the schema without rows; a JSON file's data is one set.
                        set1 = (GlobModl.fType == 8 ? this.dsSource : this.DataGridView1_DataTable().DataSet).Clone();
                    }
                    catch (Exception exception3)
                    {
                        ProjectData.SetProjectError(exception3);
                        // If the grid's table has no DataSet, Clone throws and the table itself is
                        // added to the empty set.
                        set1.Tables.Add(this.DataGridView1_DataTable());
                        ProjectData.ClearProjectError();
                    }
                    xmlFileText = set1.GetXmlSchema();
                }
                // GetXmlSchema writes the schema to a string and so declares utf-16; the
                // declaration is replaced so the shown and saved text carries no encoding
                // attribute.
                xmlFileText = Strings.Replace(xmlFileText, "<?xml version=\"1.0\" encoding=\"utf-16\"?>", "<?xml version=\"1.0\"?>", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                this.ShowProgress(70, "Create XSD schema");
                if (GlobModl.fType == 2)
                {
                    // For fType 2, every occurrence of the encoded tableName in the schema text is
                    // replaced with the encoded XmlTableName form, so the names match those used
                    // in the XML.
                    xmlFileText = Strings.Replace(xmlFileText, XmlConvert.EncodeName(GlobModl.tableName), XmlConvert.EncodeName(XmlTableName(GlobModl.tableName)), 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                }
                // The schema text goes to the preview with "xsd" as its kind.
                this.ShowInView(xmlFileText, "xsd");
                this.ShowProgress(90, "Create XSD schema");
                this.Refresh();
                this.ShowProgress(100, "Done");
                this.prgrBar.Visible = false;
                this.lblPrg.Visible = false;
            }
            catch (Exception exception5)
            {
                ProjectData.SetProjectError(exception5);
                Exception exception4 = exception5;
                // On error the progress controls are hidden and the message is shown, and
                // ShowInView is not reached.
                this.prgrBar.Visible = false;
                this.lblPrg.Visible = false;
                MessageBox.Show(exception4.Message, "Error");
                ProjectData.ClearProjectError();
            }
        }
    }
}
