/*
 * Shows one text in several forms at once: as an editable script, as a file in the browser tab, as
 * a DataSet in the Tree and Grid tabs and, for an XSD, as a schema tree in the left pane.
 * PopulateTabs is the entry for every new text; it writes TempDir\Temp.ext, reloads the DataSet
 * and, for xsd, calls LoadSchema. SchemaDoc is the shared model of the schema pane: LoadSchema
 * rebuilds it from text, the schema menu edits it node by node with each TreeNode's Tag holding
 * its XmlElement, and SchemaChanged writes it back into the script while the script is an XSD.
 * Validation reads the script, with AssignedXSD as schema when set, and fills an error list whose
 * entries line up by index with ErrPlaces. Find, replace and the chosen fonts keep their state in
 * GlobModl, which the Script and Tree tabs share.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Schema;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    public partial class XMLView : UserControl
    {
        // Controls that InitializeComponent creates and no other part declares.
        internal ToolTip BtnTips;
        /// <summary>
        /// The schema pane: each node's Tag is the XmlElement of SchemaDoc it shows, so every tree
        /// edit is made together with the matching document edit.
        /// </summary>
        internal TreeView tvSchema;
        internal OpenFileDialog openDialog;
        /// <summary>
        /// Status labels: rchTextBox_SelectionChanged refreshes the line, column, character and row
        /// labels on every caret move, and lblSchmLine copies the line only while the script is an
        /// XSD.
        /// </summary>
        internal Label HidetvSchema, lblColNumber, lblLineNumber, lblAscii, lblRowsCount, lblSchmLine;
        internal TabControl TabXML;
        internal TabPage Tab1, Tab2, Tab3, Tab4;
        internal XPButton btnValidate, btnLegend;
        internal PictureBox btnListMbrs;
        internal Panel Panel1;
        internal DataGrid DGXML;
        internal RSRichTextBox rchTextBox;
        /// <summary>The Tree tab's view of the document, as frmXSD shows a mapping.</summary>
        internal DBTreeView XMLTrVw;
        public string XMLfileName = "";
        private ImagingVariables Images = new ImagingVariables();
        /// <summary>Extension of the text in the Script tab ("xml", "xsd", "dtd").</summary>
        private string FileExt = "xml";
        /// <summary>The XSD shown in tvSchema, and the XSD text the script is validated against.</summary>
        private XmlDocument SchemaDoc;
        private string AssignedXSD = "";
        /// <summary>
        /// Detached deep copy of the last copied or cut schema element; Paste clones it again, so
        /// one copy can be pasted any number of times.
        /// </summary>
        private XmlNode SchmClip;
        /// <summary>
        /// Clone of the last copied Tree-tab node with its subtree; it holds labels and Tags only,
        /// not DataSet rows.
        /// </summary>
        private TreeNode TreeClip;
        /// <summary>
        /// One entry per error item of ErrorListBox, at the same index: X is the 1-based line, Y
        /// the 1-based position, 0 where none is known.
        /// </summary>
        private List<Point> ErrPlaces = new List<Point>();
        /// <summary>
        /// True between a mouse-down and a mouse-up on the splitter; only then does mouse movement
        /// drag it.
        /// </summary>
        private bool bSplitting;
        /// <summary>The schema pane's width as last set (the designer's, then the splitter's); LayoutPanes narrows
        /// the pane only while the view is too narrow for it.</summary>
        private int SchemaWidth;
        private const string XSDns = "http://www.w3.org/2001/XMLSchema";
        /// <summary>
        /// An empty schema document: the text that New XSD shows, and the starting point LoadSchema
        /// gets when a construct is added while no schema is loaded.
        /// </summary>
        private const string NewXSD = "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<xs:schema xmlns:xs=\"" + XSDns + "\">\n</xs:schema>";

        public XMLView(bool bShowSchema)
        {
            // Must run first: every control used below is created there, and SchemaWidth takes its
            // starting value from the tree's designed width.
            InitializeComponent();
            SchemaWidth = tvSchema.Width;
            // The Tree tab's view is built in code rather than by the designer, hosted in Panel1
            // and sized by LayoutPanes.
            XMLTrVw = new DBTreeView();
            Panel1.Controls.Add(XMLTrVw);
            rchTextBox.ContextMenu = new ContextMenu(new MenuItem[] { MenuItemEdit });
            tvSchema.ContextMenu = new ContextMenu(new MenuItem[] { MenuItemSchm });
            btnValidate.Click += MenuEditValidate_Click;
            btnLegend.Click += (s, e) => new Legend().Show();
            btnListMbrs.Click += btnListMbrs_Click;
            rchTextBox.SelectionChanged += rchTextBox_SelectionChanged;
            // Every size change lays the panes out again, because LayoutPanes places them by
            // explicit bounds rather than by docking.
            Resize += (s, e) => LayoutPanes();
        }

        /// <summary>
        /// Sizes the view and lays out its panes: a new size raises Resize, which lays them out;
        /// the same size lays them out here.
        /// </summary>
        public Size cSize
        {
            get { return Size; }
            set
            {
                if (Size == value)
                {
                    LayoutPanes();
                }
                else
                {
                    Size = value;
                }
            }
        }

        /// <summary>Lays out the schema pane, the splitter and the tabs in the view's size, below the toolbar row.</summary>
        private void LayoutPanes()
        {
            // The error list sits in BottomPanel (height 0 when hidden, 80 with errors); the top
            // panel takes the rest of the height.
            TopPanel.Height = Height - BottomPanel.Height;
            int h = TopPanel.ClientSize.Height;
            // Schema pane width: the remembered SchemaWidth, narrowed so that the tabs keep at
            // least 20 pixels, and never below 20. Example: Width 300 with SchemaWidth 400 gives w
            // = 280; Width 30 gives 20.
            int w = Math.Max(20, Math.Min(SchemaWidth, Width - 20));
            // The first 26 pixels are the toolbar row; the tree stops 27 pixels above the bottom
            // so that pnlSchemaStat, 26 pixels high, fits below it.
            tvSchema.SetBounds(0, 26, w, h - 53);
            // HidetvSchema takes exactly the tree's bounds wherever the tree is placed.
            HidetvSchema.Bounds = tvSchema.Bounds;
            spltrCenter.SetBounds(w, 26, 3, h - 26);
            pnlSchemaStat.SetBounds(0, h - 26, w, 26);
            // Undocked so that the SetBounds below takes effect; a docked control would be resized
            // by its parent's layout instead.
            TabXML.Dock = DockStyle.None;
            TabXML.SetBounds(w + 3, 26, TopPanel.ClientSize.Width - w - 3, h - 26);
            // DisplayRectangle is the page area inside the tab strip and borders, so the page
            // contents are sized to fit it.
            Size d = TabXML.DisplayRectangle.Size;
            // The script box lies between the page's 26-pixel toolbar row and pnlTabXML at the
            // page bottom; the tree view takes the whole height under the toolbar row.
            rchTextBox.SetBounds(0, 26, d.Width, d.Height - 26 - pnlTabXML.Height);
            XMLTrVw.SetBounds(0, 26, d.Width, d.Height - 26);
        }

        /// <summary>
        /// Shows a result: the text in the Script tab, the file TempDir\Temp.ext in the View tab
        /// (ShowInBrowser opens the same file), its data in the Tree and Grid tabs, and an XSD also
        /// in the schema tree.
        /// </summary>
        public void PopulateTabs(string XMLText, int TabNumber, string FileExtension)
        {
            // Lowercased once here, so the comparisons with "xsd" and the file names built from
            // FileExt do not depend on the case of an opened file's extension.
            FileExt = Strings.LCase(FileExtension);
            rchTextBox.Text = XMLText;
            // Errors of the previous text no longer apply; the next line also hides the error
            // list.
            ClearErrors();
            BottomPanel.Height = 0;
            btnValidate.Enabled = true;
            // Writing the temp file and navigating to it are best effort: a failure is dropped so
            // that the script, schema and data tabs are still filled.
            try
            {
                string path = GlobModl.TempDir + "Temp." + FileExt;
                Save(path);
                IEXMLBrowser.Navigate(path);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            // Only an XSD fills the schema pane; other texts leave the schema shown there, which
            // List Members and Assign To then still use.
            if (FileExt == "xsd")
            {
                LoadSchema(XMLText, "");
            }
            // A text that does not read as a DataSet hides the grid and leaves the Tree tab with
            // its previous content.
            try
            {
                DataSet ds = new DataSet();
                ds.ReadXml(new StringReader(XMLText));
                XMLTrVw.DataSet = ds;
                XMLTrVw.DBtrVw.Show();
                DGXML.DataSource = ds;
                DGXML.Visible = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                DGXML.Visible = false;
                ProjectData.ClearProjectError();
            }
            // Shows the requested tab and lays the panes out again, since BottomPanel's height may
            // have changed above.
            TabXML.SelectedIndex = TabNumber;
            LayoutPanes();
        }

        public void Save(string FileName)
        {
            // Writes the script text as it stands, UTF-8 without a byte order mark, replacing any
            // existing file.
            File.WriteAllText(FileName, rchTextBox.Text);
        }

        // ---- Script tab: edit menu and toolbar ----

        private void Hover(object sender, bool bEnter)
        {
            ((PictureBox)sender).BorderStyle = bEnter ? BorderStyle.FixedSingle : BorderStyle.None;
        }

        private void mnuItmEdit_Popup(object sender, EventArgs e)
        {
            // Evaluated each time the menu opens, so the items follow the current selection and
            // undo state; Paste and Select All stay enabled.
            MenuEditUndo.Enabled = rchTextBox.CanUndo;
            MenuEditCut.Enabled = rchTextBox.SelectionLength > 0;
            MenuEditCopy.Enabled = rchTextBox.SelectionLength > 0;
        }

        private void MenuEditUndo_Click(object sender, EventArgs e) { rchTextBox.Undo(); }
        private void MenuEditCut_Click(object sender, EventArgs e) { rchTextBox.Cut(); }
        private void MenuEditCopy_Click(object sender, EventArgs e) { rchTextBox.Copy(); }
        private void MenuEditPaste_Click(object sender, EventArgs e) { rchTextBox.Paste(); }
        private void MenuEditSelectAll_Click(object sender, EventArgs e) { rchTextBox.SelectAll(); }
        /// <summary>
        /// Each toolbar button forwards to its menu handler, so both ways run the same code.
        /// </summary>
        private void btnUndo_Click(object sender, EventArgs e) { MenuEditUndo_Click(sender, e); }
        private void btnCut_Click(object sender, EventArgs e) { MenuEditCut_Click(sender, e); }
        private void btnCopy_Click(object sender, EventArgs e) { MenuEditCopy_Click(sender, e); }
        private void btnPaste_Click(object sender, EventArgs e) { MenuEditPaste_Click(sender, e); }
        private void btnFind_Click(object sender, EventArgs e) { MenuEditFind_Click(sender, e); }
        private void btnReplace_Click(object sender, EventArgs e) { MenuEditReplace_Click(sender, e); }
        private void btnFont_Click(object sender, EventArgs e) { MenuEditFont_Click(sender, e); }
        private void btnIncrIntd_Click(object sender, EventArgs e) { IndentLines(true); }
        private void btnDecrIntd_Click(object sender, EventArgs e) { IndentLines(false); }

        /// <summary>Asks for the search text; an empty answer is the InputBox's Cancel and does nothing.</summary>
        private string AskFind(string Prompt, string Title, string Default)
        {
            // The InputBox opens at GlobModl.FindLeft/FindTop, the position shared by every find
            // and replace question.
            return Interaction.InputBox(Prompt, Title, Default, GlobModl.FindLeft, GlobModl.FindTop);
        }

        /// <summary>
        /// Asks for FindString (bReplace: then for FindReplaceString) and keeps the answers; false,
        /// with nothing kept, when the search text is empty.
        /// </summary>
        private bool AskFindStrings(bool bReplace)
        {
            string Title = bReplace ? "Replace" : "Find";
            string s = AskFind("Find what:", Title, GlobModl.FindString);
            // An empty search text ends the command, and the earlier FindString stays in place for
            // Find Next.
            if (s == "")
            {
                return false;
            }
            GlobModl.FindString = s;
            if (bReplace)
            {
                // The replacement may be empty; ReplaceAll then deletes every match.
                GlobModl.FindReplaceString = AskFind("Replace with:", Title, GlobModl.FindReplaceString);
            }
            return true;
        }

        /// <summary>How the find and replace commands compare: case-sensitive when FindCase is on.</summary>
        private static CompareMethod FindCompare
        {
            // CompareMethod.Text ignores case, so with FindCase off "item" also matches "ITEM".
            get { return GlobModl.FindCase ? CompareMethod.Binary : CompareMethod.Text; }
        }

        private static string AddToList(string List, string Item)
        {
            // The list holds items each followed by "|", newest first; a new item goes in front
            // unless already present, and the leading "|" makes the check match whole items only.
            // Example: List "b|a|" with Item "c" gives "c|b|a|"; Item "a" leaves it as it is; an
            // empty List with "x" gives "x|".
            return Strings.InStr("|" + List, "|" + Item + "|") > 0 ? List : Item + "|" + List;
        }

        private void MenuEditFind_Click(object sender, EventArgs e)
        {
            if (!AskFindStrings(false))
            {
                return;
            }
            // FindMode is 0 here and 1 in MenuEditReplace_Click; the search text also joins
            // FindList.
            GlobModl.FindMode = 0;
            GlobModl.FindList = AddToList(GlobModl.FindList, GlobModl.FindString);
            FindNext();
        }

        private void MenuEditFindNext_Click(object sender, EventArgs e)
        {
            GlobModl.F3pres = true;
            // With no search text yet, Find Next asks for one first, as Find does.
            if (string.IsNullOrEmpty(GlobModl.FindString))
            {
                MenuEditFind_Click(sender, e);
            }
            else
            {
                FindNext();
            }
        }

        /// <summary>
        /// Selects the next match after the selection (FindUp: the one before it); past the last
        /// match it wraps to the first (FindUp: to the last).
        /// </summary>
        private void FindNext()
        {
            CompareMethod cm = FindCompare;
            string t = rchTextBox.Text;
            int pos;
            if (GlobModl.FindUp)
            {
                // InStrRev with Start = SelectionStart only finds a match lying wholly within the
                // text before the selection, so the current match is skipped; at the very start
                // nothing lies before it, and 0 leads straight to the wrap.
                pos = rchTextBox.SelectionStart > 0 ? Strings.InStrRev(t, GlobModl.FindString, rchTextBox.SelectionStart, cm) : 0;
                if (pos == 0)
                {
                    // Wrap: Start -1 searches backwards from the end of the text.
                    pos = Strings.InStrRev(t, GlobModl.FindString, -1, cm);
                }
            }
            else
            {
                // Searches from the 1-based position just after the selection. Example: text
                // "abab", FindString "ab", first "ab" selected (start 0, length 2): the search
                // begins at 3, finds 3, and characters 2 and 3 are selected next.
                pos = Strings.InStr(rchTextBox.SelectionStart + rchTextBox.SelectionLength + 1, t, GlobModl.FindString, cm);
                if (pos == 0)
                {
                    // Wrap to the first match from the top; if this finds none either, the text
                    // holds no match at all.
                    pos = Strings.InStr(t, GlobModl.FindString, cm);
                }
            }
            GlobModl.FindFound = pos > 0;
            if (!GlobModl.FindFound)
            {
                MessageBox.Show("Cannot find \"" + GlobModl.FindString + "\"", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // InStr positions are 1-based and the text box's are 0-based, hence pos - 1.
            GlobModl.FindLast = pos - 1;
            rchTextBox.Select(pos - 1, Strings.Len(GlobModl.FindString));
            rchTextBox.ScrollToCaret();
        }

        private void MenuEditReplace_Click(object sender, EventArgs e)
        {
            if (!AskFindStrings(true))
            {
                return;
            }
            GlobModl.FindMode = 1;
            GlobModl.FindList = AddToList(GlobModl.FindList, GlobModl.FindString);
            GlobModl.FindReplaceList = AddToList(GlobModl.FindReplaceList, GlobModl.FindReplaceString);
            ReplaceAll();
        }

        /// <summary>Replaces every match of FindString in the script by FindReplaceString.</summary>
        private void ReplaceAll()
        {
            CompareMethod cm = FindCompare;
            // Checked first so that, with no match, the script and its undo state stay untouched
            // and the user is told.
            GlobModl.FindFound = Strings.InStr(rchTextBox.Text, GlobModl.FindString, cm) > 0;
            if (!GlobModl.FindFound)
            {
                MessageBox.Show("Cannot find \"" + GlobModl.FindString + "\"", "Replace", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // Start 1 and count -1 replace every match in the whole text, compared as FindCompare
            // says; the whole text is then set again.
            rchTextBox.Text = Strings.Replace(rchTextBox.Text, GlobModl.FindString, GlobModl.FindReplaceString, 1, -1, cm);
        }

        /// <summary>Shows the font dialog for Current; the chosen font, or null on Cancel.</summary>
        private static Font AskFont(Font Current)
        {
            using (FontDialog fd = new FontDialog { Font = Current })
            {
                return fd.ShowDialog() == DialogResult.OK ? fd.Font : null;
            }
        }

        private void MenuEditFont_Click(object sender, EventArgs e)
        {
            Font f = AskFont(rchTextBox.Font);
            if (f != null)
            {
                // The chosen font is applied and kept in GlobModl as name, size and style texts.
                rchTextBox.Font = f;
                GlobModl.EditFont = f.Name;
                // The size is rounded to a whole number before it is kept as text; for example
                // 9.75 becomes "10".
                GlobModl.EditSize = Conversions.ToString(Math.Round(f.Size));
                // FontStyle.ToString() gives names such as "Bold, Italic", the form that
                // DBTreeView.FontValue parses back.
                GlobModl.EditStyle = f.Style.ToString();
            }
        }

        /// <summary>Adds (or removes) two spaces, or a tab, at the start of every selected line.</summary>
        private void IndentLines(bool bIncrease)
        {
            string t = rchTextBox.Text;
            int s0 = rchTextBox.SelectionStart;
            // s1 is the last selected character (s0 with no selection); taking SelectionLength - 1
            // keeps a selection that ends just after a line break from reaching the next line.
            int s1 = s0 + Math.Max(rchTextBox.SelectionLength - 1, 0);
            // a is the start of the line holding s0, the character after the previous line break,
            // or 0 on the first line.
            int a = s0 == 0 ? 0 : t.LastIndexOf('\n', s0 - 1) + 1;
            // b is the line break that ends the line of s1, or the end of the text.
            int b = s1 >= t.Length ? -1 : t.IndexOf('\n', s1);
            if (b < 0)
            {
                b = t.Length;
            }
            // Example: text "ab\ncd\nef" with "b\nc" selected (start 1, length 3) gives s0 = 1, s1
            // = 3, a = 0 and b = 5, so the block is "ab\ncd"; indenting makes it "  ab\n  cd".
            string block = t.Substring(a, b - a);
            // With Multiline, ^ matches at the start of each line in the block. Decreasing removes
            // one tab or up to two leading spaces per line, so a line indented by one space loses
            // just that space.
            block = bIncrease ? Regex.Replace(block, "^", "  ", RegexOptions.Multiline) : Regex.Replace(block, "^(\t| {1,2})", "", RegexOptions.Multiline);
            rchTextBox.Text = t.Substring(0, a) + block + t.Substring(b);
            // The changed lines stay selected, so the button can be pressed again for the same
            // block.
            rchTextBox.Select(a, block.Length);
        }

        /// <summary>Inserts at the caret the end tag of the innermost element still open before it.</summary>
        private void btnComplTag_Click(object sender, EventArgs e)
        {
            List<string> open = new List<string>();
            // Scans the text before the caret for tags: group 1 is "/" on an end tag, group 2 is
            // the name, group 3 is "/" on an empty-element tag.
            foreach (Match m in Regex.Matches(Strings.Left(rchTextBox.Text, rchTextBox.SelectionStart), @"<(/?)([\w:.\-]+)[^<>]*?(/?)>"))
            {
                if (m.Groups[3].Value == "/")
                {
                    // An empty-element tag such as <br/> opens nothing.
                    continue;
                }
                if (m.Groups[1].Value == "")
                {
                    open.Add(m.Groups[2].Value);
                }
                else
                {
                    // An end tag closes the latest open element of its name and every element
                    // opened after it, so unclosed inner elements drop out. Example:
                    // "<a><b><c></b>" leaves [a], and the button inserts "</a>". An end tag with
                    // no open match is ignored.
                    int i = open.LastIndexOf(m.Groups[2].Value);
                    if (i >= 0)
                    {
                        open.RemoveRange(i, open.Count - i);
                    }
                }
            }
            if (open.Count > 0)
            {
                // Inserted in place of any selection.
                rchTextBox.SelectedText = "</" + open[open.Count - 1] + ">";
            }
        }

        /// <summary>List Members: the element names of the schema (or else of the script) at the caret.</summary>
        private void btnListMbrs_Click(object sender, EventArgs e)
        {
            // With a schema loaded, the list offers the names declared by its element definitions;
            // otherwise it offers the element names used in the script itself.
            XmlDocument doc = SchemaDoc;
            string xpath = "//*[local-name()='element']/@name";
            if (doc == null)
            {
                doc = new XmlDocument();
                // A script that is not well-formed raises no message here; the parse error is
                // dropped.
                try
                {
                    doc.LoadXml(rchTextBox.Text);
                }
                catch (XmlException ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
                xpath = "//*";
            }
            lstbxHints.Items.Clear();
            foreach (XmlNode n in doc.SelectNodes(xpath))
            {
                // The schema query yields name attributes, whose Value is the declared name; the
                // script query yields elements, whose Name includes any prefix.
                string name = n is XmlAttribute ? n.Value : n.Name;
                // Each name appears once in the list.
                if (!lstbxHints.Items.Contains(name))
                {
                    lstbxHints.Items.Add(name);
                }
            }
            Point p = rchTextBox.GetPositionFromCharIndex(rchTextBox.SelectionStart);
            // The list opens one font height below the caret's line, offset by the text box's
            // position.
            lstbxHints.Location = new Point(rchTextBox.Left + p.X, rchTextBox.Top + p.Y + rchTextBox.Font.Height);
            // An empty list stays hidden.
            lstbxHints.Visible = lstbxHints.Items.Count > 0;
            lstbxHints.BringToFront();
            lstbxHints.Focus();
        }

        private void lstbxHints_Dbl_Click(object sender, EventArgs e)
        {
            if (lstbxHints.SelectedItem != null)
            {
                // Inserts the chosen name as a start tag at the caret, replacing any selection.
                rchTextBox.SelectedText = "<" + Conversions.ToString(lstbxHints.SelectedItem) + ">";
            }
            lstbxHints.Visible = false;
            rchTextBox.Focus();
        }

        private void lstbxHints_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                // Enter picks the item as a double-click does; Escape closes the list without
                // inserting anything.
                lstbxHints_Dbl_Click(sender, e);
            }
            else if (e.KeyCode == Keys.Escape)
            {
                lstbxHints.Visible = false;
                rchTextBox.Focus();
            }
        }

        /// <summary>
        /// Checks that the script is well-formed and, with an XSD assigned, valid against it; each
        /// error goes to the list below the tabs with its line and position.
        /// </summary>
        private void MenuEditValidate_Click(object sender, EventArgs e)
        {
            ClearErrors();
            // DTD processing is ignored, so a DOCTYPE does not stop the read.
            XmlReaderSettings st = new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore };
            // Schema validation problems come through this handler and reading goes on, so all of
            // them are listed; a well-formedness error is thrown instead and ends the read at the
            // first one.
            st.ValidationEventHandler += (s, a) => AddError(a.Exception.LineNumber, a.Exception.LinePosition, a.Message);
            try
            {
                if (AssignedXSD != "")
                {
                    // The assigned XSD is read from its text; one that cannot be compiled throws
                    // XmlSchemaException, which is listed with place 0, 0.
                    st.Schemas.Add(null, XmlReader.Create(new StringReader(AssignedXSD)));
                    st.ValidationType = ValidationType.Schema;
                }
                using (XmlReader r = XmlReader.Create(new StringReader(rchTextBox.Text), st))
                {
                    // Reading to the end is the whole check; the content itself is not kept.
                    while (r.Read())
                    {
                    }
                }
            }
            catch (XmlException ex)
            {
                ProjectData.SetProjectError(ex);
                AddError(ex.LineNumber, ex.LinePosition, ex.Message);
                ProjectData.ClearProjectError();
            }
            catch (XmlSchemaException ex)
            {
                ProjectData.SetProjectError(ex);
                AddError(0, 0, "XSD: " + ex.Message);
                ProjectData.ClearProjectError();
            }
            if (ErrorListBox.Items.Count == 0)
            {
                // This item has no ErrPlaces entry, so double-clicking it does nothing.
                ErrorListBox.Items.Add("Validation passed: no errors.");
            }
            // Shows the list at 80 pixels; LayoutPanes then shrinks the panes above it.
            BottomPanel.Height = 80;
            LayoutPanes();
        }

        /// <summary>Empties the error list and the places of its errors.</summary>
        private void ClearErrors()
        {
            // Both lists are cleared together so that their indexes stay in step.
            ErrorListBox.Items.Clear();
            ErrPlaces.Clear();
        }

        private void AddError(int Line, int Position, string Message)
        {
            // Entries go into both lists in the same order, so ErrorListBox item i refers to
            // ErrPlaces[i].
            ErrPlaces.Add(new Point(Line, Position));
            ErrorListBox.Items.Add("Line " + Conversions.ToString(Line) + ", position " + Conversions.ToString(Position) + ": " + Message);
        }

        /// <summary>Puts the caret on the place of the double-clicked error in the Script tab.</summary>
        private void ErrorListBox_DoubleClick(object sender, EventArgs e)
        {
            int i = ErrorListBox.SelectedIndex;
            if (i < 0 || i >= ErrPlaces.Count)
            {
                return;
            }
            string t = rchTextBox.Text;
            int start = 0;
            // Moves past X - 1 line breaks to the start of the error's line; a line beyond the
            // text's end gives -1, which is taken as 0 below.
            for (int l = 1; l < ErrPlaces[i].X && start >= 0; l++)
            {
                int nl = t.IndexOf('\n', start);
                start = nl < 0 ? -1 : nl + 1;
            }
            TabXML.SelectedTab = Tab2;
            rchTextBox.Select(Math.Min(Math.Max(start, 0) + Math.Max(ErrPlaces[i].Y - 1, 0), t.Length), 0);
            rchTextBox.Focus();
        }

        private void btnAssignFrom_Click(object sender, EventArgs e)
        {
            openDialog.Filter = "XSD Files (*.xsd)|*.xsd";
            if (openDialog.ShowDialog() == DialogResult.OK)
            {
                // The file's text becomes the validation schema and is also shown in the schema
                // pane.
                AssignedXSD = File.ReadAllText(openDialog.FileName);
                LoadSchema(AssignedXSD, openDialog.FileName);
                btnValidate.Enabled = true;
            }
        }

        private void btnAssignTo_Click(object sender, EventArgs e)
        {
            if (SchemaDoc != null)
            {
                // The schema pane's current content, edits included, becomes the schema the script
                // is validated against.
                AssignedXSD = SchemaText();
                btnValidate.Enabled = true;
            }
        }

        // ---- Schema tree and its bar ----

        /// <summary>Reads an XSD into tvSchema; structure errors are listed like validation errors.</summary>
        private void LoadSchema(string XSDText, string FileName)
        {
            tvSchema.Nodes.Clear();
            // Reset first so that, if the text does not load, SchemaDoc stays null and List
            // Members falls back to the script.
            SchemaDoc = null;
            ClearErrors();
            XmlSchema sch = null;
            try
            {
                // Schema structure errors come through the handler without stopping the read; text
                // that is not well-formed throws instead.
                sch = XmlSchema.Read(new StringReader(XSDText), (s, a) => AddError(a.Exception.LineNumber, a.Exception.LinePosition, a.Message));
            }
            catch (XmlException ex)
            {
                ProjectData.SetProjectError(ex);
                AddError(ex.LineNumber, ex.LinePosition, ex.Message);
                ProjectData.ClearProjectError();
            }
            if (sch != null)
            {
                // The root node is named after the file, or "schema" for text without a file.
                TreeNode root = tvSchema.Nodes.Add(FileName == "" ? "schema" : Path.GetFileName(FileName));
                AddSchemaItems(sch, root);
                root.Expand();
                tvSchema.SelectedNode = root;
            }
            // The error pane opens only when the schema produced errors.
            BottomPanel.Height = ErrorListBox.Items.Count > 0 ? 80 : 0;
        }

        /// <summary>
        /// The schema as written by the schema object model becomes SchemaDoc; each of its XSD
        /// elements becomes a node (text Prefix + kind + name, the Legend's icon, Tag the element).
        /// </summary>
        private void AddSchemaItems(XmlSchema ScheElm, TreeNode NodeParent, string Prefix)
        {
            // Writing the schema object and loading the result gives SchemaDoc; the tree and every
            // later edit work on this rewritten document, not on the text that was read.
            StringWriter sw = new StringWriter();
            ScheElm.Write(sw);
            SchemaDoc = new XmlDocument();
            SchemaDoc.LoadXml(sw.ToString());
            // The root's Tag is the schema element itself, so constructs added under the root
            // become top-level children of the schema.
            NodeParent.Tag = SchemaDoc.DocumentElement;
            foreach (XmlNode n in SchemaDoc.DocumentElement.ChildNodes)
            {
                AddSchemaNode(n, NodeParent, Prefix);
            }
        }

        /// <summary>Entry i + 1 names the XSD elements shown with Legend icon i; "schema" and unlisted names get icon 0.</summary>
        private static readonly string[] SchemaKinds = ("|schema|complexType|group attributeGroup|annotation|sequence choice all|enumeration pattern length minLength maxLength " +
            "minInclusive maxInclusive minExclusive maxExclusive totalDigits fractionDigits whiteSpace|restriction list union extension simpleContent " +
            "complexContent|appinfo|attribute|any anyAttribute|element|simpleType|documentation").Split('|');

        private void AddSchemaNode(XmlNode Node, TreeNode NodeParent, string Prefix)
        {
            XmlElement el = Node as XmlElement;
            if (el == null)
            {
                // Text, comments and other non-element nodes get no tree node.
                return;
            }
            TreeNode t = NodeParent.Nodes.Add(Prefix + SchemaLabel(el));
            t.Tag = el;
            // Each entry is padded with spaces so that only whole names match: "attribute" finds
            // entry 9 (icon 8), not entry 3, which lists "attributeGroup". Example: "sequence" is
            // in entry 5, so its icon is 4; an unlisted name gives -1 - 1, raised to 0. Entry 0 is
            // the empty text before the first "|" and matches nothing.
            t.ImageIndex = Math.Max(Array.FindIndex(SchemaKinds, k => (" " + k + " ").Contains(" " + el.LocalName + " ")) - 1, 0);
            t.SelectedImageIndex = t.ImageIndex;
            foreach (XmlNode c in el.ChildNodes)
            {
                // Children are added recursively with the same prefix, so the tree mirrors the
                // element nesting.
                AddSchemaNode(c, t, Prefix);
            }
        }

        private static string SchemaLabel(XmlElement el)
        {
            // The attributes are joined without a separator. Example: <xs:element name="Order"/>
            // reads "element Order"; for a bare sequence, Trim drops the trailing space and leaves
            // "sequence".
            return Strings.Trim(el.LocalName + " " + el.GetAttribute("name") + el.GetAttribute("ref") + el.GetAttribute("value") + el.GetAttribute("xpath") + el.GetAttribute("schemaLocation"));
        }

        private string SchemaText()
        {
            StringWriter sw = new StringWriter();
            // A writer over a StringWriter declares utf-16; the replace below makes the
            // declaration read utf-8, the encoding File.WriteAllText uses when the script is
            // saved.
            using (XmlWriter w = XmlWriter.Create(sw, new XmlWriterSettings { Indent = true }))
            {
                SchemaDoc.Save(w);
            }
            return Strings.Replace(sw.ToString(), "utf-16", "utf-8");
        }

        /// <summary>After an edit of the schema tree: the script shows the schema when it holds one.</summary>
        private void SchemaChanged()
        {
            // A script holding XML or DTD text keeps it; only an XSD script is rewritten from
            // SchemaDoc.
            if (FileExt == "xsd")
            {
                rchTextBox.Text = SchemaText();
            }
        }

        /// <summary>Adds a new XSD construct (with one attribute, if given) under the selected node.</summary>
        private void AddSchemaConstruct(string Construct, string AttrName, string AttrValue)
        {
            if (SchemaDoc == null)
            {
                // With no schema yet, an empty one is loaded, which also creates and selects the
                // root node used below.
                LoadSchema(NewXSD, "");
            }
            // Without a selection the construct goes under the root.
            TreeNode t = tvSchema.SelectedNode ?? tvSchema.Nodes[0];
            // Created with the schema element's own prefix and the XSD namespace, so it is written
            // as, for example, xs:element.
            XmlElement el = SchemaDoc.CreateElement(SchemaDoc.DocumentElement.Prefix, Construct, XSDns);
            // Only a global type has a name; one inside an element is anonymous.
            if (AttrName != "" && !(t.Parent != null && Construct.EndsWith("Type")))
            {
                el.SetAttribute(AttrName, AttrValue);
            }
            ((XmlNode)t.Tag).AppendChild(el);
            AddSchemaNode(el, t, "");
            t.Expand();
            // Nodes.Add appends last, as AppendChild did in the document, so LastNode is the
            // construct just added.
            tvSchema.SelectedNode = t.LastNode;
            SchemaChanged();
        }

        /// <summary>
        /// Each entry passes the construct, the attribute that names, types or locates it, and a
        /// placeholder value; an empty attribute name adds the construct bare. Example: the first
        /// gives &lt;xs:element name="NewElement"/&gt; under the root.
        /// </summary>
        private void MenuSchmAdd1_Click(object sender, EventArgs e) { AddSchemaConstruct("element", "name", "NewElement"); }
        private void MenuSchmAdd2_Click(object sender, EventArgs e) { AddSchemaConstruct("attribute", "name", "NewAttribute"); }
        private void MenuSchmAdd3_Click(object sender, EventArgs e) { AddSchemaConstruct("complexType", "name", "NewComplexType"); }
        private void MenuSchmAdd4_Click(object sender, EventArgs e) { AddSchemaConstruct("simpleType", "name", "NewSimpleType"); }
        private void MenuSchmAdd5_Click(object sender, EventArgs e) { AddSchemaConstruct("group", "name", "NewGroup"); }
        private void MenuSchmAdd6_Click(object sender, EventArgs e) { AddSchemaConstruct("attributeGroup", "name", "NewAttributeGroup"); }
        private void MenuSchmAdd7_Click(object sender, EventArgs e) { AddSchemaConstruct("enumeration", "value", "NewFacet"); }
        private void MenuSchmAdd8_Click(object sender, EventArgs e) { AddSchemaConstruct("sequence", "", ""); }
        private void MenuSchmAdd9_Click(object sender, EventArgs e) { AddSchemaConstruct("choice", "", ""); }
        private void MenuSchmAdd10_Click(object sender, EventArgs e) { AddSchemaConstruct("all", "", ""); }
        private void MenuSchmAdd11_Click(object sender, EventArgs e) { AddSchemaConstruct("restriction", "base", "xs:string"); }
        private void MenuSchmAdd12_Click(object sender, EventArgs e) { AddSchemaConstruct("union", "memberTypes", "xs:string"); }
        private void MenuSchmAdd13_Click(object sender, EventArgs e) { AddSchemaConstruct("list", "itemType", "xs:string"); }
        private void MenuSchmAdd14_Click(object sender, EventArgs e) { AddSchemaConstruct("annotation", "", ""); }
        private void MenuSchmAdd15_Click(object sender, EventArgs e) { AddSchemaConstruct("documentation", "", ""); }
        private void MenuSchmAdd16_Click(object sender, EventArgs e) { AddSchemaConstruct("appinfo", "", ""); }
        private void MenuSchmAdd17_Click(object sender, EventArgs e) { AddSchemaConstruct("any", "", ""); }
        private void MenuSchmAdd18_Click(object sender, EventArgs e) { AddSchemaConstruct("anyAttribute", "", ""); }
        private void MenuSchmAdd19_Click(object sender, EventArgs e) { AddSchemaConstruct("simpleContent", "", ""); }
        private void MenuSchmAdd20_Click(object sender, EventArgs e) { AddSchemaConstruct("complexContent", "", ""); }
        private void MenuSchmAdd21_Click(object sender, EventArgs e) { AddSchemaConstruct("extension", "base", "xs:string"); }
        /// <summary>
        /// These two add references to a group or an attribute group rather than definitions, hence
        /// ref instead of name.
        /// </summary>
        private void MenuSchmAdd22_Click(object sender, EventArgs e) { AddSchemaConstruct("group", "ref", "NewGroup"); }
        private void MenuSchmAdd23_Click(object sender, EventArgs e) { AddSchemaConstruct("attributeGroup", "ref", "NewAttributeGroup"); }
        private void MenuSchmAdd24_Click(object sender, EventArgs e) { AddSchemaConstruct("import", "", ""); }
        private void MenuSchmAdd25_Click(object sender, EventArgs e) { AddSchemaConstruct("include", "schemaLocation", "NewSchema.xsd"); }
        private void MenuSchmAdd26_Click(object sender, EventArgs e) { AddSchemaConstruct("unique", "name", "NewUnique"); }
        private void MenuSchmAdd27_Click(object sender, EventArgs e) { AddSchemaConstruct("key", "name", "NewKey"); }
        private void MenuSchmAdd28_Click(object sender, EventArgs e) { AddSchemaConstruct("keyref", "name", "NewKeyRef"); }
        private void MenuSchmAdd29_Click(object sender, EventArgs e) { AddSchemaConstruct("field", "xpath", "."); }
        private void MenuSchmAdd30_Click(object sender, EventArgs e) { AddSchemaConstruct("selector", "xpath", "."); }
        private void MenuSchmAdd31_Click(object sender, EventArgs e) { AddSchemaConstruct("notation", "name", "NewNotation"); }
        private void MenuSchmAdd32_Click(object sender, EventArgs e) { AddSchemaConstruct("redefine", "schemaLocation", "NewSchema.xsd"); }

        private void MenuItemSchm_Popup(object sender, EventArgs e)
        {
            // The node commands need a selection; Paste also needs something copied or cut.
            bool b = tvSchema.SelectedNode != null;
            MenuSchmPrpt.Enabled = b;
            MenuSchmCut.Enabled = b;
            MenuSchmCopy.Enabled = b;
            MenuSchmDelete.Enabled = b;
            MenuSchmPaste.Enabled = b && SchmClip != null;
        }

        private void mnuSchmCopy_Click(object sender, EventArgs e)
        {
            if (tvSchema.SelectedNode != null)
            {
                // A deep copy detached from the tree, so later edits of the original do not reach
                // the copy.
                SchmClip = ((XmlNode)tvSchema.SelectedNode.Tag).CloneNode(true);
            }
        }

        private void mnuSchmCut_Click(object sender, EventArgs e)
        {
            // Copy, then delete; since the root cannot be deleted, Cut on the root only copies it.
            mnuSchmCopy_Click(sender, e);
            mnuSchmDelete_Click(sender, e);
        }

        private void mnuSchmPaste_Click(object sender, EventArgs e)
        {
            TreeNode t = tvSchema.SelectedNode;
            if (t != null && SchmClip != null)
            {
                // Appends a fresh clone, so the same copy can be pasted again.
                XmlNode n = ((XmlNode)t.Tag).AppendChild(SchmClip.CloneNode(true));
                AddSchemaNode(n, t, "");
                t.Expand();
                SchemaChanged();
            }
        }

        /// <summary>Deletes the selected construct; the schema root itself stays.</summary>
        private void mnuSchmDelete_Click(object sender, EventArgs e)
        {
            TreeNode t = tvSchema.SelectedNode;
            if (t != null && t.Parent != null)
            {
                // The XML node and the tree node are removed together, so the tree and the
                // document stay in step.
                XmlNode n = (XmlNode)t.Tag;
                n.ParentNode.RemoveChild(n);
                t.Remove();
                SchemaChanged();
            }
        }

        /// <summary>Shows the selected construct's attributes as name="value" text to edit.</summary>
        private void MenuSchmPrpt_Click(object sender, EventArgs e)
        {
            TreeNode t = tvSchema.SelectedNode;
            if (t == null)
            {
                return;
            }
            XmlElement el = (XmlElement)t.Tag;
            string a = "";
            foreach (XmlAttribute at in el.Attributes)
            {
                // Example: an element with a name and a type reads name="Order" type="xs:string"
                // in the prompt.
                a = a + at.Name + "=\"" + at.Value + "\" ";
            }
            a = Interaction.InputBox("Properties of " + el.LocalName + ":", "Properties", Strings.Trim(a), -1, -1);
            // Cancel or an empty answer leaves the attributes as they were.
            if (a == "")
            {
                return;
            }
            try
            {
                XmlDocument d = new XmlDocument();
                // The edited text is parsed as the attributes of a dummy element, so the XML
                // parser checks its syntax; a failure reaches the catch before RemoveAll, leaving
                // the element unchanged.
                d.LoadXml("<p " + a + "/>");
                el.Attributes.RemoveAll();
                foreach (XmlAttribute at in d.DocumentElement.Attributes)
                {
                    // ImportNode copies each attribute into SchemaDoc, since nodes of the dummy
                    // document cannot be appended to it directly.
                    el.Attributes.Append((XmlAttribute)SchemaDoc.ImportNode(at, true));
                }
                // The label may change with name, ref, value, xpath or schemaLocation.
                t.Text = SchemaLabel(el);
                SchemaChanged();
            }
            catch (XmlException ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, "Properties", MessageBoxButtons.OK, MessageBoxIcon.Error);
                ProjectData.ClearProjectError();
            }
        }

        private void btnNewXML_Click(object sender, EventArgs e)
        {
            // A new document starts as an XML declaration only, shown with tab index 1 selected.
            PopulateTabs("<?xml version=\"1.0\" encoding=\"utf-8\"?>\n", 1, "xml");
        }

        private void btnNewXSD_Click(object sender, EventArgs e)
        {
            PopulateTabs(NewXSD, 1, "xsd");
        }

        private void btnOpen_Click(object sender, EventArgs e)
        {
            openDialog.Filter = "XML Files (*.xml)|*.xml|XSD Files (*.xsd)|*.xsd|DTD Files (*.dtd)|*.dtd|All Files (*.*)|*.*";
            if (openDialog.ShowDialog() == DialogResult.OK)
            {
                XMLfileName = openDialog.FileName;
                // Mid from position 2 drops the extension's dot: "Order.XSD" gives "XSD", which
                // PopulateTabs lowercases.
                PopulateTabs(File.ReadAllText(XMLfileName), 1, Strings.Mid(Path.GetExtension(XMLfileName), 2));
            }
        }

        /// <summary>The Script tab's status labels as the caret moves: its line and column, the code of the
        /// character after it and the number of lines; the schema pane's line too while the script is an XSD.</summary>
        private void rchTextBox_SelectionChanged(object sender, EventArgs e)
        {
            string t = rchTextBox.Text;
            string before = t.Substring(0, Math.Min(rchTextBox.SelectionStart, t.Length));
            // Example: with "ab\ncd" before the caret this shows Ln 2 and Col 3, since the last
            // line break is at index 2 and 5 - 2 = 3; on the first line LastIndexOf gives -1, so
            // Col is the length plus one.
            lblLineNumber.Text = "Ln " + (before.Count(c => c == '\n') + 1);
            lblColNumber.Text = "Col " + (before.Length - before.LastIndexOf('\n'));
            // The UTF-16 code of the character after the caret; empty at the end of the text.
            lblAscii.Text = "ASCII " + (before.Length < t.Length ? Strings.AscW(t[before.Length]).ToString() : "");
            lblRowsCount.Text = "Rows " + (t.Count(c => c == '\n') + 1);
            if (FileExt == "xsd") lblSchmLine.Text = lblLineNumber.Text;
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            // The demo check of File > Save Output (frmMain.SaveTarget).
            if (GlobModl.bConsoleAppExprd)
            {
                frmRegister register = new frmRegister();
                register.curAppName = "XML Converter";
                register.frmNumber = "48572";
                register.frmHeight = 1024;
                register.ShowDialog();
                register.Dispose();
                return;
            }
            // Example: FileExt "xsd" gives the filter "XSD Files (*.xsd)|*.xsd|All Files
            // (*.*)|*.*".
            using (SaveFileDialog dlg = new SaveFileDialog { Filter = Strings.UCase(FileExt) + " Files (*." + FileExt + ")|*." + FileExt + "|All Files (*.*)|*.*" })
            {
                // The default name keeps the opened file's base name with the current extension;
                // with no file opened it is only the extension, such as ".xml".
                dlg.FileName = Path.GetFileNameWithoutExtension(XMLfileName) + "." + FileExt;
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    Save(dlg.FileName);
                }
            }
        }

        private void btnPrint_Click(object sender, EventArgs e)
        {
            string[] lines = rchTextBox.Lines;
            // li is captured by the handler and survives between its calls, so each page continues
            // at the first line not yet printed.
            int li = 0;
            PrintDocument pd = new PrintDocument();
            pd.PrintPage += (s, a) =>
            {
                float y = a.MarginBounds.Top;
                // Draws one text line per line height, from the top margin down to the bottom
                // margin.
                while (li < lines.Length && y < a.MarginBounds.Bottom)
                {
                    a.Graphics.DrawString(lines[li], rchTextBox.Font, Brushes.Black, a.MarginBounds.Left, y);
                    li++;
                    y += rchTextBox.Font.GetHeight(a.Graphics);
                }
                // Another page is requested while lines remain.
                a.HasMorePages = li < lines.Length;
            };
            try
            {
                // The document prints only after the dialog's OK; printing errors are shown in a
                // message box.
                using (PrintDialog dlg = new PrintDialog { Document = pd })
                {
                    if (dlg.ShowDialog() == DialogResult.OK)
                    {
                        pd.Print();
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, "Print", MessageBoxButtons.OK, MessageBoxIcon.Error);
                ProjectData.ClearProjectError();
            }
        }

        private void btnSchmCut_Click(object sender, EventArgs e) { mnuSchmCut_Click(sender, e); }
        private void btnSchmCopy_Click(object sender, EventArgs e) { mnuSchmCopy_Click(sender, e); }
        private void btnSchmPaste_Click(object sender, EventArgs e) { mnuSchmPaste_Click(sender, e); }
        private void btnSchmPrprt_Click(object sender, EventArgs e) { MenuSchmPrpt_Click(sender, e); }

        /// <summary>Open XSD in separate window: the schema in a view of its own.</summary>
        private void btnOpenTo_Click(object sender, EventArgs e)
        {
            if (SchemaDoc != null)
            {
                // The new view gets the schema as text from SchemaText, so edits in either window
                // do not reach the other's SchemaDoc.
                Form f = new Form { Text = "XSD Schema", Size = new Size(640, 480) };
                XMLView v = new XMLView(true);
                f.Controls.Add(v);
                f.Show();
                v.PopulateTabs(SchemaText(), 1, "xsd");
            }
        }

        private void spltrCenter_Mouse_Down(object sender, MouseEventArgs e) { bSplitting = true; }

        private void spltrCenter_Mouse_Move(object sender, MouseEventArgs e)
        {
            if (bSplitting)
            {
                // e.X is relative to the splitter, so adding it moves the splitter under the
                // pointer.
                spltrCenter.Left += e.X;
            }
        }

        private void spltrCenter_Mouse_Up(object sender, MouseEventArgs e)
        {
            bSplitting = false;
            // The dropped position becomes the remembered width, which LayoutPanes then clamps to
            // the view.
            SchemaWidth = spltrCenter.Left;
            LayoutPanes();
        }

        // ---- Tree tab ----

        private void btnTreeCopy_Click(object sender, EventArgs e)
        {
            if (XMLTrVw.DBtrVw.SelectedNode != null)
            {
                // Clone copies the node with its subtree; the Tree tab's edit commands never
                // change the DataSet itself.
                TreeClip = (TreeNode)XMLTrVw.DBtrVw.SelectedNode.Clone();
            }
        }

        private void btnTreeCut_Click(object sender, EventArgs e)
        {
            btnTreeCopy_Click(sender, e);
            // Without a selection, neither the copy nor the removal does anything.
            XMLTrVw.DBtrVw.SelectedNode?.Remove();
        }

        private void btnTreePaste_Click(object sender, EventArgs e)
        {
            // Pastes a fresh clone under the selected node, or at the top level without a
            // selection, so one copy can be pasted repeatedly.
            if (TreeClip != null)
            {
                (XMLTrVw.DBtrVw.SelectedNode?.Nodes ?? XMLTrVw.DBtrVw.Nodes).Add((TreeNode)TreeClip.Clone());
            }
        }

        private void btnTreeEdit_Click(object sender, EventArgs e)
        {
            // Label editing is switched on here and stays on afterwards.
            XMLTrVw.DBtrVw.LabelEdit = true;
            XMLTrVw.DBtrVw.SelectedNode?.BeginEdit();
        }

        private TreeNode FindNode(TreeNodeCollection Nodes, string Text)
        {
            // Depth-first, parent before children, always from the top; the first node whose text
            // contains Text wins, compared as FindCompare says.
            foreach (TreeNode n in Nodes)
            {
                if (Strings.InStr(n.Text, Text, FindCompare) > 0)
                {
                    return n;
                }
                TreeNode c = FindNode(n.Nodes, Text);
                if (c != null)
                {
                    return c;
                }
            }
            return null;
        }

        private void btnTreeFind_Click(object sender, EventArgs e)
        {
            if (!AskFindStrings(false))
            {
                return;
            }
            TreeNode n = FindNode(XMLTrVw.DBtrVw.Nodes, GlobModl.FindString);
            GlobModl.FindFound = n != null;
            if (n == null)
            {
                MessageBox.Show("Cannot find \"" + GlobModl.FindString + "\"", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else
            {
                XMLTrVw.DBtrVw.SelectedNode = n;
            }
        }

        private void ReplaceNodes(TreeNodeCollection Nodes)
        {
            foreach (TreeNode n in Nodes)
            {
                // Changes every node's text in the subtree; only the labels change, not the Tags
                // or the DataSet behind them.
                n.Text = Strings.Replace(n.Text, GlobModl.FindString, GlobModl.FindReplaceString, 1, -1, FindCompare);
                ReplaceNodes(n.Nodes);
            }
        }

        private void btnTreeReplace_Click(object sender, EventArgs e)
        {
            if (!AskFindStrings(true))
            {
                return;
            }
            ReplaceNodes(XMLTrVw.DBtrVw.Nodes);
        }

        private void btnTreeFonts_Click(object sender, EventArgs e)
        {
            Font f = AskFont(XMLTrVw.DBtrVw.Font);
            if (f != null)
            {
                XMLTrVw.DBtrVw.Font = f;
                // Kept the same way as the script's font: the name, the rounded size and the
                // FontStyle text, a form that DBTreeView.FontValue reads.
                GlobModl.TreeFont = f.Name;
                GlobModl.TreeFontSize = Conversions.ToString(Math.Round(f.Size));
                GlobModl.TreeFontStyle = f.Style.ToString();
            }
        }

        // ---- Hover feedback of the picture-box buttons ----
        private void btnComplTag_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnComplTag_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnDecrIntd_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnDecrIntd_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnIncrIntd_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnIncrIntd_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnCut_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnCut_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnCopy_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnCopy_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnPaste_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnPaste_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnUndo_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnUndo_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnFind_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnFind_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnReplace_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnReplace_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnFont_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnFont_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnAssignFrom_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnAssignFrom_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnTreeCut_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnTreeCut_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnTreeCopy_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnTreeCopy_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnTreePaste_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnTreePaste_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnTreeEdit_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnTreeEdit_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnTreeFind_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnTreeFind_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnTreeReplace_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnTreeReplace_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnTreeFonts_Mouse_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnTreeFonts_Mouse_Leave(object sender, EventArgs e) => Hover(sender, false);
        /// <summary>
        /// Like the pairs above, these set the border through Hover, which casts the sender to
        /// PictureBox, so only PictureBox controls may use them.
        /// </summary>
        private void btnNewXML_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnNewXML_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnNewXSD_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnNewXSD_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnOpen_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnOpen_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnSave_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnSave_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnPrint_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnPrint_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnSchmCut_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnSchmCut_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnSchmCopy_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnSchmCopy_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnSchmPaste_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnSchmPaste_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnSchmPrprt_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnSchmPrprt_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnOpenTo_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnOpenTo_Leave(object sender, EventArgs e) => Hover(sender, false);
        private void btnAssignTo_Enter(object sender, EventArgs e) => Hover(sender, true);
        private void btnAssignTo_Leave(object sender, EventArgs e) => Hover(sender, false);

        /// <summary>
        /// Shows any exception from building the schema tree as an error box instead of letting it
        /// propagate to the caller.
        /// </summary>
        private void AddSchemaItems(XmlSchema ScheElm, TreeNode NodeParent)
        {
            try
            {
                // An empty prefix, so node texts are the bare labels.
                AddSchemaItems(ScheElm, NodeParent, "");
            }
            catch (Exception ex)
            {
                // The dialog is titled as a validation error, whatever exception was actually
                // thrown.
                MessageBox.Show(ex.Message, "XSD Schema Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

        }
    }
}
