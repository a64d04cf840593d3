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
public class XMLViewTests
{
    const BindingFlags BF = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
    const string Doc = "<?xml version=\"1.0\"?>\n<root>\n<item id=\"1\">alpha</item>\n<item id=\"2\">beta alpha</item>\n</root>";

    static XMLView View(string text, string ext)
    {
        Form f = new Form { Size = new Size(900, 600) };
        XMLView v = new XMLView(true);
        f.Controls.Add(v);
        v.cSize = f.ClientSize;
        f.Show();
        v.PopulateTabs(text, 1, ext);
        return v;
    }

    static T Get<T>(object o, string name)
    {
        FieldInfo fi = o.GetType().GetField(name, BF);
        return (T)(fi != null ? fi.GetValue(o) : o.GetType().GetProperty(name, BF).GetValue(o));
    }

    static FieldInfo Glob(string name) => typeof(XMLView).Assembly.GetType("XMLConverter.GlobModl").GetField(name);
    static RichTextBox Text(XMLView v) => Get<RichTextBox>(v, "rchTextBox");
    static void Click(XMLView v, string name) => typeof(Control).GetMethod("OnClick", BF).Invoke(Get<Control>(v, name), new object[] { EventArgs.Empty });
    static void Menu(XMLView v, string name) => Get<MenuItem>(v, name).PerformClick();
    static string[] Errors(XMLView v) => Get<ListBox>(v, "ErrorListBox").Items.Cast<object>().Select(o => o.ToString()).ToArray();

    /// <summary>Answers the next modal dialogs: input boxes get the given texts, each is confirmed.</summary>
    static Timer Answer(params string[] replies)
    {
        Queue<string> q = new Queue<string>(replies);
        Timer t = new Timer { Interval = 150 };
        t.Tick += (s, e) =>
        {
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
            {
                TextBox tb = f.Controls.OfType<TextBox>().FirstOrDefault();
                if (tb != null && q.Count > 0) tb.Text = q.Dequeue();
                ((Button)f.AcceptButton).PerformClick();
            }
        };
        t.Start();
        return t;
    }

    [Fact]
    public void EditCutPasteIndentAndCompleteTag()
    {
        XMLView v = View(Doc, "xml");
        RichTextBox r = Text(v);
        r.Select(r.Text.IndexOf("<item"), 5);
        Menu(v, "MenuEditCut");
        Assert.DoesNotContain("<item id=\"1\"", r.Text);
        Click(v, "btnPaste");
        Assert.Equal(Doc, r.Text);
        r.Select(r.Text.IndexOf("<item"), 30);
        Click(v, "btnIncrIntd");
        Assert.Contains("\n  <item id=\"1\">alpha</item>\n  <item id=\"2\">", r.Text);
        Click(v, "btnDecrIntd");
        Assert.Equal(Doc, r.Text);
        r.Text = "<a><b x=\"1\"/><c>t</c><d>";
        r.Select(r.Text.Length, 0);
        Click(v, "btnComplTag");
        Click(v, "btnComplTag");
        Assert.Equal("<a><b x=\"1\"/><c>t</c><d></d></a>", r.Text);
        Click(v, "btnComplTag");
        Assert.EndsWith("</d></a>", r.Text);
    }

    [Fact]
    public void FindNextWrapsAndReplaceChangesEveryMatch()
    {
        XMLView v = View(Doc, "xml");
        RichTextBox r = Text(v);
        Glob("FindString").SetValue(null, "ALPHA");
        Glob("FindCase").SetValue(null, false);
        r.Select(0, 0);
        Menu(v, "MenuEditFindNext");
        int first = r.SelectionStart;
        Assert.Equal(Doc.IndexOf("alpha"), first);
        Menu(v, "MenuEditFindNext");
        Assert.Equal(Doc.LastIndexOf("alpha"), r.SelectionStart);
        Menu(v, "MenuEditFindNext");
        Assert.Equal(first, r.SelectionStart);
        using (Answer("alpha", "gamma"))
            Click(v, "btnReplace");
        Assert.Equal(Doc.Replace("alpha", "gamma"), r.Text);
        Assert.StartsWith("gamma|", (string)Glob("FindReplaceList").GetValue(null));
    }

    [Fact]
    public void FindWithEmptyTextChangesNothing()
    {
        XMLView v = View(Doc, "xml");
        RichTextBox r = Text(v);
        Glob("FindString").SetValue(null, "");
        r.Select(3, 2);
        using (Answer(""))
            Menu(v, "MenuEditFindNext");
        Assert.Equal(3, r.SelectionStart);
        Assert.Equal("", Glob("FindString").GetValue(null));
    }

    [Fact]
    public void TreeTabShowsTheDocument()
    {
        XMLView v = View(Doc, "xml");
        Assert.NotEmpty(Get<TreeView>(Get<object>(v, "XMLTrVw"), "DBtrVw").Nodes);
    }

    [Fact]
    public void ValidateListsTheErrorAndDoubleClickGoesToIt()
    {
        XMLView v = View(Doc, "xml");
        Menu(v, "MenuEditValidate");
        Assert.Equal(new[] { "Validation passed: no errors." }, Errors(v));
        Text(v).Text = "<root>\n<a>\n</root>";
        Menu(v, "MenuEditValidate");
        Assert.StartsWith("Line 3, position 3:", Errors(v).Single());
        ListBox lb = Get<ListBox>(v, "ErrorListBox");
        lb.SelectedIndex = 0;
        typeof(Control).GetMethod("OnDoubleClick", BF).Invoke(lb, new object[] { EventArgs.Empty });
        Assert.Equal("<root>\n<a>\n</".Length, Text(v).SelectionStart);
    }

    [Fact]
    public void NewXsdWithElementAndAttributeSavesAndOpensAgain()
    {
        XMLView v = View(Doc, "xml");
        Click(v, "btnNewXSD");
        Menu(v, "MenuSchmAdd1");
        Menu(v, "MenuSchmAdd3");
        Menu(v, "MenuSchmAdd2");
        string path = Path.Combine(Path.GetTempPath(), "xmlview-test.xsd");
        v.Save(path);
        XMLView w = View(File.ReadAllText(path), "xsd");
        TreeNode el = Get<TreeView>(w, "tvSchema").Nodes[0].Nodes[0];
        Assert.Equal("element NewElement", el.Text);
        Assert.Equal("complexType", el.Nodes[0].Text);
        Assert.Equal("attribute NewAttribute", el.Nodes[0].Nodes[0].Text);
        // The schema is assigned to an XML that breaks it: validation lists the schema error.
        Click(w, "btnAssignTo");
        Text(w).Text = "<NewElement NewAttribute=\"x\" other=\"y\"/>";
        Menu(w, "MenuEditValidate");
        Assert.Contains("other", Errors(w).Single());
    }
}
