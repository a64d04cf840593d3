using System;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using XMLConverter;
using Xunit;

// The grid's column menu, filters, preferences and printing, through frmMain's own handlers on a
// table bound to its grid as opening a source binds it. Printing needs a printer (run-tests adds
// the cups-pdf one).
public class GridTests : IDisposable
{
    const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public;
    readonly frmMain f = new frmMain();
    readonly DataGridView grid;
    readonly object[] saved = typeof(GlobModl).GetFields(Any).Select(x => x.GetValue(null)).ToArray();

    static object Call(object o, string name, params object[] a) => o.GetType().GetMethod(name, Any).Invoke(o, a);
    static object Get(object o, string name) => o.GetType().GetField(name, Any)?.GetValue(o) ?? o.GetType().GetProperty(name, Any).GetValue(o);
    static void Set(object o, string name, object v) => o.GetType().GetField(name, Any).SetValue(o, v);
    void Click(string handler) => Call(f, handler, f, EventArgs.Empty);

    // Runs open, which shows a modal dialog of type T, and hands the shown dialog to act.
    static void WithDialog<T>(Action open, Action<T> act) where T : Form
    {
        var timer = new Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            var d = Application.OpenForms.OfType<T>().FirstOrDefault(x => x.Visible);
            if (d == null) return;
            timer.Stop();
            act(d);
        };
        timer.Start();
        open();
        timer.Stop();
    }

    public GridTests()
    {
        WithDialog<frmFront>(f.Show, d => d.Close());
        GlobModl.bConsoleAppExprd = false;
        GlobModl.MultipleTables = false;
        var t = new DataTable("People");
        t.Columns.Add("Name");
        t.Columns.Add("Born", typeof(DateTime));
        t.Columns.Add("Price", typeof(double));
        t.Columns.Add("City");
        t.Rows.Add("Anna", new DateTime(1980, 3, 5), 12.5, "Paris");
        t.Rows.Add("Bob", new DateTime(1975, 7, 1), 8.0, "Rome");
        t.Rows.Add("Cid", new DateTime(1990, 12, 24), 30.25, "Paris");
        t.Rows.Add("Dan", new DateTime(2001, 1, 2), 5.0, "Oslo");
        var ds = new DataSet("people.xlsx");
        ds.Tables.Add(t);
        Set(f, "dsSource", ds);
        ((TreeView)Get(f, "tvwData")).Nodes.Add("people.xlsx").Nodes.Add("People");
        GlobModl.tableName = "People";
        var bs = (BindingSource)Get(f, "BindingSource1");
        bs.DataSource = t;
        grid = f.DataGridView1;
        grid.DataSource = bs;
        grid.Visible = true;
        f.lblDGVTitle.Text = "People";
    }

    public void Dispose()
    {
        foreach (var x in typeof(GlobModl).GetFields(Any).Zip(saved, (fi, v) => new { fi, v })) if (!x.fi.IsLiteral && !x.fi.IsInitOnly) x.fi.SetValue(null, x.v);
        f.Dispose();
        // Dialogs the program closes but does not dispose (frmFilter, PrintPreviewDialog1) would
        // stay among the open forms of the next test.
        foreach (Form x in Application.OpenForms.Cast<Form>().ToList()) x.Dispose();
    }

    string[] Names() => grid.Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow).Select(r => r.Cells[0].Value.ToString()).ToArray();

    [Fact]
    public void ColumnMenuHidesFreezesAndShowsUniqueRowsOnlyPastTheDemoCheck()
    {
        // Demo: the registration dialog instead of the action.
        GlobModl.bConsoleAppExprd = true;
        Set(f, "clickedColumn", 2);
        WithDialog<frmRegister>(() => Click("menuColumn1_Click"), d => d.Close());
        Assert.True(grid.Columns[2].Visible);

        GlobModl.bConsoleAppExprd = false;
        Click("menuColumn1_Click");
        Assert.False(grid.Columns["Price"].Visible);
        // The XSD made afterwards follows the grid: the hidden column is no element of a row.
        Click("ToolStripMenuItem10_Click");
        string xsd = ((XMLView)Get(f, "XMLVw")).rchTextBox.Text;
        Assert.Contains("element name=\"City\"", xsd);
        Assert.DoesNotContain("element name=\"Price\"", xsd);

        Set(f, "clickedColumn", 1);
        Click("menuColumn_Opened");
        Assert.Equal("Freeze Column", f.menuColumn4.Text);
        Click("menuColumn4_Click");
        Assert.True(grid.Columns[1].Frozen);
        Assert.True(grid.Columns[1].HeaderCell.Style.Font.Italic);

        Set(f, "clickedColumn", 3);
        Click("menuColumn5_Click");
        Assert.Equal(new[] { "Dan", "Anna", "Bob" }, Names());
        Assert.Contains("[Unique]", grid.Columns["City"].HeaderText);
        Set(f, "clickedColumn", grid.Columns["City"].Index);
        Click("menuColumn5_Click");
        Assert.Equal(4, Names().Length);
    }

    // Move Right twice, Move Left once, then right past the last column, which leaves it put.
    [Fact]
    public void MoveRightAndLeftReorderTheColumnsAndTheXsdFollows()
    {
        Set(f, "clickedColumn", 0);
        Click("menuColumn2_Click");
        Click("menuColumn2_Click");
        Click("ToolStripMenuItem10_Click");
        string xsd = ((XMLView)Get(f, "XMLVw")).rchTextBox.Text;
        Assert.True(xsd.IndexOf("element name=\"Price\"") < xsd.IndexOf("element name=\"Name\""));
        Set(f, "clickedColumn", 3);
        Click("menuColumn3_Click");
        Set(f, "clickedColumn", 0);
        Click("menuColumn2_Click");
        Assert.Equal(new[] { "Born", "Price", "City", "Name" }, grid.Columns.Cast<DataGridViewColumn>().OrderBy(c => c.DisplayIndex).Select(c => c.Name));
    }

    // The filter dialog on the grid: City equal to Paris and a date range on Born.
    [Fact]
    public void FilterByValueAndDateRangeLeavesMatchingRows()
    {
        WithDialog<frmFilter>(() => Click("btnFilter_Click"), d =>
        {
            d.tbl.Rows[0]["City"] = "Paris";
            d.tblXtra.Rows[0]["Born"] = ">=^|^'01/01/1985'^and^<^|^'12/31/1995'";
            d.Controls.OfType<Panel>().SelectMany(p => p.Controls.OfType<Button>()).First(b => b.Text == "Filter").PerformClick();
        });
        Assert.Equal(new[] { "Cid" }, Names());
        Assert.True(grid.ReadOnly);
        Assert.False(f.btnFilter.Enabled);
        Assert.Contains("Filtered: ", f.lblDGVTitle.Text);
    }

    // Filter Column on Price: the number dialog builds the range, the text operators their like.
    [Fact]
    public void FilterColumnBuildsNumberRangeAndTextOperatorExpressions()
    {
        Set(f, "clickedColumn", 2);
        WithDialog<frmFilter>(() => Click("menuColumn6_Click"), d =>
        {
            WithDialog<frmFilterNumeric>(() => d.Controls.OfType<Panel>().SelectMany(p => p.Controls.OfType<Button>()).First(b => b.Text == "Condition...").PerformClick(), n =>
            {
                n.ComboBox1.Text = ">";
                n.TextBox1.Text = "6";
                n.ComboBox2.Text = "<=";
                n.TextBox2.Text = "12.5";
                Call(n, "Button_Click", n.btnFilter, EventArgs.Empty);
            });
            Assert.Equal(">^|^6^and^<=^|^12.5", d.tblXtra.Rows[0]["Price"]);
            d.tblXtra.Rows[0]["Name"] = "# begins with^|^A";
            Call(d, "btnOk_Click", d, EventArgs.Empty);
        });
        Assert.Equal(new[] { "Anna" }, Names());
        Assert.Equal(1, Call(f, "ColumnDataType", "String"));
        Assert.Equal(3, Call(f, "ColumnDataType", "Double"));
    }

    // A letter typed into a number box is refused with the box's own warning.
    [Fact]
    public void NumberBoxRefusesALetterWithItsWarning()
    {
        var n = new frmFilterNumeric();
        n.Show();
        var box = n.TextBox1;
        var key = new KeyPressEventArgs('x');
        Call(box, "OnKeyPress", key);
        Assert.True(key.Handled);
        var tip = (ToolTip)Get(box, "toolTip1");
        Assert.StartsWith("Please enter numbers", tip.GetToolTip(box));
        n.Dispose();
    }

    [Fact]
    public void DistinctRowsKeepTheFirstRowOfEachValue()
    {
        var t = (DataTable)((BindingSource)Get(f, "BindingSource1")).DataSource;
        var d = new DataTableDistinct().SelectDistinct(t, "City", false, "Price > 6");
        Assert.Equal(new[] { "Anna", "Bob" }, d.Rows.Cast<DataRow>().Select(r => (string)r["Name"]).OrderBy(x => x).ToArray());
    }

    // Preferences change the grid at once; closing stores them and the next start applies them.
    [Fact]
    public void GridPreferencesApplyAndAreKeptAfterARestart()
    {
        Click("btnOptions_Click");
        var o = Application.OpenForms.OfType<frmOptions>().Single();
        var editors = (System.Collections.Generic.Dictionary<string, Control>)Get(o, "editors");
        editors["DGVCellBorderStyle"].Text = "None";
        ((CheckBox)editors["AlternateColors"]).Checked = true;
        editors["DataGridAltBackColor"].BackColor = Color.FromArgb(255, 1, 2, 3);
        editors["GridFontSize"].Text = "11";
        Call(o, "btnOk_Click", o, EventArgs.Empty);
        Assert.Equal(DataGridViewCellBorderStyle.None, grid.CellBorderStyle);
        Assert.Equal(Color.FromArgb(255, 1, 2, 3).ToArgb(), grid.AlternatingRowsDefaultCellStyle.BackColor.ToArgb());
        Assert.Equal(11f, grid.DefaultCellStyle.Font.Size);

        GlobModl.bClose = false;
        // Closing may show the announcement (frmAd) first.
        WithDialog<frmAd>(() => Call(f, "frmMain_Closing", f, new System.ComponentModel.CancelEventArgs()), d => d.Close());
        GlobModl.DGVCellBorderStyle = "Raised";
        GlobModl.GridFontSize = "8";
        using (var next = new frmMain())
        {
            Call(next, "LoadSettings");
            Assert.Equal(DataGridViewCellBorderStyle.None, next.DataGridView1.CellBorderStyle);
            Assert.Equal(11f, next.DataGridView1.DefaultCellStyle.Font.Size);
        }
        foreach (string key in new[] { "DGVCellBorderStyle", "AlternateColors", "DataGridAltBackColor", "GridFontSize" })
            Interaction.DeleteSetting("XMLConverter", "Options", key);
    }

    // Renders a document as the print preview does and returns its pages.
    static PreviewPageInfo[] Render(PrintDocument doc)
    {
        var pc = new PreviewPrintController();
        doc.PrintController = pc;
        doc.Print();
        return pc.GetPreviewPageInfo();
    }

    static int Dark(Image page)
    {
        var bmp = new Bitmap(page);
        int n = 0;
        for (int x = 0; x < bmp.Width; x += 2)
            for (int y = 0; y < bmp.Height; y += 2)
                if (bmp.GetPixel(x, y).GetBrightness() < 0.5f && bmp.GetPixel(x, y).A > 0) n++;
        return n;
    }

    [Fact]
    public void GridPrintPreviewShowsTheGridAndSavesItsPageAsPng()
    {
        PreviewPageInfo[] pages = null;
        WithDialog<DataGridViewPrintPreview>(() => Click("btnPrint_Click"), p =>
        {
            pages = Render(p.Document);
            p.Close();
        });
        Assert.Single(pages);
        string png = System.IO.Path.GetTempFileName() + ".png";
        pages[0].Image.Save(png, System.Drawing.Imaging.ImageFormat.Png);
        Assert.True(Dark(Image.FromFile(png)) > 100);
        System.IO.File.Delete(png);
    }

    // File > Print Preview shows the target (the right pane's text) over as many pages as it needs,
    // and shows it again from the first line.
    [Fact]
    public void TargetPrintPreviewPaginatesTheTarget()
    {
        ((XMLView)Get(f, "XMLVw")).rchTextBox.Text = string.Join("\n", Enumerable.Range(1, 150).Select(i => "<row n=\"" + i + "\"/>"));
        int first = 0, second = 0;
        WithDialog<PrintPreviewDialog>(() => Click("ToolStripMenuItem24_Click"), p =>
        {
            first = Render(p.Document).Length;
            second = Render(p.Document).Length;
            p.Close();
        });
        Assert.True(first > 1);
        Assert.Equal(first, second);
    }
}
