/*
 * Exercises the XMLView editor control inside plain forms: editing buttons, find and replace,
 * status labels, layout, validation, XSD building, saving and raw key messages. View builds each
 * instance the way frmMain does and records its form so that Dispose can close it. Click raises a
 * control's protected OnClick, so controls without PerformClick still fire their handlers. Modal
 * dialogs are handled by Answer's timer, which fills in and confirms them while the click that
 * opened them blocks; a using block around the click stops the timer afterwards.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using XMLConverter;
using Xunit;

// The XML view as frmMain joins it: created with XMLView(true), put in a panel, sized through
// cSize and filled through PopulateTabs; buttons and menu items are clicked through their wiring.
public class XMLViewTests : IDisposable
{
    readonly List<Form> forms = new List<Form>();
    public void Dispose() => forms.ForEach(f => f.Close());

    const BindingFlags BF = BindingFlags.Instance | BindingFlags.NonPublic;
    const string Doc = "<?xml version=\"1.0\"?>\n<root>\n<item id=\"1\">alpha</item>\n<item id=\"2\">beta alpha</item>\n</root>";

    XMLView View(string text, string ext)
    {
        Form f = new Form { Size = new Size(900, 600) };
        forms.Add(f);
        XMLView v = new XMLView(true);
        f.Controls.Add(v);
        // cSize is set after the view joins the form and before the form is shown.
        v.cSize = f.ClientSize;
        f.Show();
        v.PopulateTabs(text, 1, ext);
        return v;
    }

    /// <summary>
    /// OnClick is protected, so it is raised through reflection.
    /// </summary>
    static void Click(Control c) => typeof(Control).GetMethod("OnClick", BF).Invoke(c, new object[] { EventArgs.Empty });
    static string[] Errors(XMLView v) => v.ErrorListBox.Items.Cast<object>().Select(o => o.ToString()).ToArray();

    /// <summary>Answers the next modal dialogs: the text box (or file name box) of each gets the next reply, then it is confirmed.</summary>
    static Timer Answer(params string[] replies)
    {
        Queue<string> q = new Queue<string>(replies);
        Timer t = new Timer { Interval = 150 };
        t.Tick += (s, e) =>
        {
            // Each tick answers every modal form open at that moment; the first TextBox or
            // editable ComboBox gets the next reply, if any are left.
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
            {
                Control box = f.Controls.OfType<TextBox>().Cast<Control>().Concat(f.Controls.OfType<ComboBox>().Where(c => c.DropDownStyle == ComboBoxStyle.DropDown)).FirstOrDefault();
                if (box != null && q.Count > 0) box.Text = q.Dequeue();
                // A dialog without an accept button is simply closed.
                if (f.AcceptButton != null) f.AcceptButton.PerformClick(); else f.Close();
            }
        };
        t.Start();
        return t;
    }

    [Fact]
    public void EditCutPasteIndentAndCompleteTag()
    {
        XMLView v = View(Doc, "xml");
        RichTextBox r = v.rchTextBox;
        r.Select(r.Text.IndexOf("<item"), 5);
        v.MenuEditCut.PerformClick();
        Assert.DoesNotContain("<item id=\"1\"", r.Text);
        Click(v.btnPaste);
        // Paste puts the cut "<item" back at the caret, restoring the original document exactly.
        Assert.Equal(Doc, r.Text);
        // Thirty characters from the first <item reach into the second item line, so both lines
        // get two spaces and decreasing the indent takes them away again.
        r.Select(r.Text.IndexOf("<item"), 30);
        Click(v.btnIncrIntd);
        Assert.Contains("\n  <item id=\"1\">alpha</item>\n  <item id=\"2\">", r.Text);
        Click(v.btnDecrIntd);
        Assert.Equal(Doc, r.Text);
        r.Text = "<a><b x=\"1\"/><c>t</c><d>";
        r.Select(4, 1);
        Click(v.btnCut);
        // Cut then Undo leaves the text unchanged before the completion checks.
        Click(v.btnUndo);
        r.Select(r.Text.Length, 0);
        // With the caret at the end, the first completion closes <d> and the second closes <a>; a
        // third adds nothing because every tag is already closed.
        Click(v.btnComplTag);
        Click(v.btnComplTag);
        Assert.Equal("<a><b x=\"1\"/><c>t</c><d></d></a>", r.Text);
        Click(v.btnComplTag);
        Assert.EndsWith("</d></a>", r.Text);
        r.Font = new Font(FontFamily.GenericMonospace, 11, FontStyle.Bold);
        // No replies: the modal form the font button opens is confirmed unchanged, and the current
        // font's name, size and style are stored in GlobModl.
        using (Answer())
            Click(v.btnFont);
        Assert.Equal(new[] { r.Font.Name, "11", "Bold" }, new[] { GlobModl.EditFont, GlobModl.EditSize, GlobModl.EditStyle });
    }

    [Fact]
    public void FindNextWrapsAndReplaceChangesEveryMatch()
    {
        XMLView v = View(Doc, "xml");
        RichTextBox r = v.rchTextBox;
        // Upper-case search text with FindCase off checks case-insensitive matching.
        GlobModl.FindString = "ALPHA";
        GlobModl.FindCase = false;
        r.Select(0, 0);
        v.MenuEditFindNext.PerformClick();
        Assert.Equal(Doc.IndexOf("alpha"), r.SelectionStart);
        v.MenuEditFindNext.PerformClick();
        Assert.Equal(Doc.LastIndexOf("alpha"), r.SelectionStart);
        v.MenuEditFindNext.PerformClick();
        Assert.Equal(Doc.IndexOf("alpha"), r.SelectionStart);
        // Replies go to the modal prompts in the order they appear: the search text, then the
        // replacement.
        using (Answer("alpha", "gamma"))
            Click(v.btnReplace);
        Assert.Equal(Doc.Replace("alpha", "gamma"), r.Text);
        // The replacement pair is recorded at the front of FindReplaceList, followed by a |.
        Assert.StartsWith("gamma|", GlobModl.FindReplaceList);
    }

    [Fact]
    public void FindWithEmptyTextChangesNothing()
    {
        XMLView v = View(Doc, "xml");
        GlobModl.FindString = "";
        v.rchTextBox.Select(3, 2);
        using (Answer(""))
            v.MenuEditFindNext.PerformClick();
        // An empty reply leaves the selection where it was and stores no search text.
        Assert.Equal(3, v.rchTextBox.SelectionStart);
        Assert.Equal("", GlobModl.FindString);
    }

    [Fact]
    public void StatusLabelsFollowTheCaret()
    {
        XMLView v = View(Doc, "xml");
        v.rchTextBox.Select(Doc.IndexOf("alpha"), 0);
        Assert.Equal(new[] { "Ln 3", "Col 14", "ASCII 97", "Rows 5" }, new[] { v.lblLineNumber, v.lblColNumber, v.lblAscii, v.lblRowsCount }.Select(l => l.Text));
    }

    [Fact]
    public void SchemaPaneKeepsItsWidthAfterTheViewWasNarrow()
    {
        XMLView v = View(Doc, "xml");
        int width = v.tvSchema.Width;
        // Narrowing squeezes the schema pane; widening again must bring back its earlier width,
        // not keep the squeezed one.
        v.cSize = new Size(100, 500);
        v.cSize = new Size(880, 500);
        Assert.Equal(width, v.tvSchema.Width);
    }

    [Fact]
    public void ToolbarButtonsLieClearOfTheTabsAndTheSplitter()
    {
        XMLView v = View(Doc, "xsd");
        // The splitter is itself a PictureBox, so it is left out of the buttons checked against
        // it.
        foreach (PictureBox b in v.TopPanel.Controls.OfType<PictureBox>().Where(b => b != v.spltrCenter))
        {
            Assert.False(b.Bounds.IntersectsWith(v.TabXML.Bounds), b.Name);
            Assert.False(b.Bounds.IntersectsWith(v.spltrCenter.Bounds), b.Name);
        }
    }

    [Fact]
    public void TreeTabShowsTheDocument()
    {
        // Attributes appear in the tree as "id = 1" style child nodes under the first node.
        Assert.Contains("id = 1", View(Doc, "xml").XMLTrVw.DBtrVw.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
    }

    [Fact]
    public void ValidateListsTheErrorAndDoubleClickGoesToIt()
    {
        XMLView v = View(Doc, "xml");
        v.MenuEditValidate.PerformClick();
        Assert.Equal(new[] { "Validation passed: no errors." }, Errors(v));
        v.rchTextBox.Text = "<root>\n<a>\n</root>";
        v.MenuEditValidate.PerformClick();
        Assert.StartsWith("Line 3, position 3:", Errors(v).Single());
        v.ErrorListBox.SelectedIndex = 0;
        typeof(Control).GetMethod("OnDoubleClick", BF).Invoke(v.ErrorListBox, new object[] { EventArgs.Empty });
        Assert.Equal("<root>\n<a>\n</".Length, v.rchTextBox.SelectionStart);
    }

    [Fact]
    public void NewXsdWithElementAndAttributeSavesAndOpensAgain()
    {
        XMLView v = View(Doc, "xml");
        Click(v.btnNewXSD);
        // The three schema menu items build the element, complexType and attribute that are found
        // again after reopening.
        v.MenuSchmAdd1.PerformClick();
        v.MenuSchmAdd3.PerformClick();
        v.MenuSchmAdd2.PerformClick();
        string path = Path.Combine(Path.GetTempPath(), "xmlview-test.xsd");
        File.Delete(path);
        GlobModl.bConsoleAppExprd = true; // demo mode: the registration dialog instead of the save
        using (Answer(path))
            Click(v.btnSave);
        // In demo mode the save never happens, so the file is not written.
        Assert.False(File.Exists(path));
        GlobModl.bConsoleAppExprd = false;
        using (Answer(path))
            Click(v.btnSave);
        // A second view opens the saved file, so the schema tree is rebuilt from disk.
        XMLView w = View(Doc, "xml");
        using (Answer(path))
            Click(w.btnOpen);
        TreeNode el = w.tvSchema.Nodes[0].Nodes[0];
        Assert.Equal("element NewElement", el.Text);
        Assert.Equal("complexType", el.Nodes[0].Text);
        Assert.Equal("attribute NewAttribute", el.Nodes[0].Nodes[0].Text);
        // The schema is assigned to an XML that breaks it: validation lists the schema error.
        Click(w.btnAssignTo);
        w.rchTextBox.Text = "<NewElement NewAttribute=\"x\" other=\"y\"/>";
        w.MenuEditValidate.PerformClick();
        // The undeclared attribute other yields the single schema error.
        Assert.Contains("other", Errors(w).Single());
    }

    [Fact]
    public void SaveOutputWritesTheViewText()
    {
        string path = Path.Combine(Path.GetTempPath(), "xmlview-output.xml");
        File.Delete(path);
        frmMain m = new frmMain();
        // The timer starts before Show, so it is already running when ToolStripMenuItem8 opens its
        // save dialog and can fill in the path.
        using (Answer(path))
        {
            m.Show();
            XMLView v = (XMLView)typeof(frmMain).GetProperty("XMLVw", BF).GetValue(m);
            v.PopulateTabs(Doc, 1, "xml");
            typeof(frmMain).GetField("targetExt", BF).SetValue(m, "xml");
            GlobModl.tableName = "t";
            GlobModl.bConsoleAppExprd = false;
            m.ToolStripMenuItem8.PerformClick();
            m.Close();
        }
        // The file must hold the view text unchanged.
        Assert.Equal(Doc, File.ReadAllText(path));
    }

    [Fact]
    public void KeysTypedInTheScriptReachTheKeyEventsAndTheText()
    {
        XMLView v = View(Doc, "xml");
        RichTextBox r = v.rchTextBox;
        List<Keys> down = new List<Keys>();
        r.KeyDown += (s, e) => down.Add(e.KeyCode);
        r.Select(0, 0);
        // 0x100 is WM_KEYDOWN and 0x102 is WM_CHAR; sending them to WndProc directly, key-down
        // first, mimics typing a without keyboard focus.
        foreach (Message m in new[] { Message.Create(r.Handle, 0x100, (IntPtr)Keys.A, IntPtr.Zero), Message.Create(r.Handle, 0x102, (IntPtr)'a', IntPtr.Zero) })
            typeof(Control).GetMethod("WndProc", BF).Invoke(r, new object[] { m });
        Assert.Equal(Keys.A, Assert.Single(down));
        // The character is inserted at the caret, offset 0, before the XML declaration.
        Assert.StartsWith("a<?xml", r.Text);
    }
}
