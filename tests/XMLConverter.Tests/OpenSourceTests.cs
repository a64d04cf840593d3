/*
 * Each test writes a source file into a shared temp folder, opens it in a new frmMain through the
 * program's own open handler, and reads back the tree nodes, the table in dsSource and any message
 * box text. Plain or delimited text, zipped Office XML and SQLite databases are the source kinds.
 * The constructor resets the GlobModl settings these tests read, and single tests then change them
 * further. Open and Answered invoke a handler while a WinForms timer polls the open forms: a form
 * with a msgbox_text field has its text kept in message and is closed, and any other form gets its
 * Open or Save button clicked.
 */
using System;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Mono.Data.Sqlite;
using XMLConverter;
using Xunit;

// File > Open Data Source as a user does it: the open dialog is answered with the file, the
// tree and the grid are read back.
public class OpenSourceTests : IDisposable
{
    const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;
    /// <summary>
    /// One folder for every test; Write and the other builders overwrite files of the same name.
    /// </summary>
    static readonly string Dir = Path.Combine(Path.GetTempPath(), "opensource-tests");
    /// <summary>
    /// Text of the last message box answered; a test that saw none still reads the empty string.
    /// </summary>
    string message = "";
    /// <summary>
    /// Every frmMain made by Open, disposed after the test.
    /// </summary>
    readonly System.Collections.Generic.List<Form> forms = new System.Collections.Generic.List<Form>();

    /// <summary>
    /// Looks for a property first and then a field; a name that is neither throws.
    /// </summary>
    static object M(object o, string name) => o.GetType().GetProperty(name, Any)?.GetValue(o) ?? o.GetType().GetField(name, Any).GetValue(o);

    public OpenSourceTests()
    {
        Directory.CreateDirectory(Dir);
        Directory.CreateDirectory(GlobModl.TempDir); // as the main window's Load does; these tests open without showing it
        // The trailing slash matters, since the program joins AppPath with file names.
        GlobModl.AppPath = Path.GetDirectoryName(typeof(frmMain).Assembly.Location) + "/";
        GlobModl.XlsConvertMode = false;
        GlobModl.allowHdr = true;
        GlobModl.Delimited = true;
        GlobModl.DelimitedChr = ";";
        GlobModl.MultipleTables = false;
        GlobModl.WordWdth = 80;
    }

    /// <summary>
    /// Forms are only disposed here; none is closed before this.
    /// </summary>
    public void Dispose() => forms.ForEach(f => f.Dispose());

    // Opens the file through the open dialog; answers the dialog and any message box on the way.
    frmMain Open(string path, frmMain form = null)
    {
        // Without a form a new one is made and kept for disposal; passing one opens the second
        // source into the same window.
        if (form == null) forms.Add(form = new frmMain());
        var dialog = (OpenFileDialog)M(form, "dlgOpen");
        // The open dialog the handler shows starts with this name, so clicking its Open button
        // picks the file.
        dialog.FileName = path;
        Answered(form, "OpenItem_Click");
        return form;
    }

    // Runs a handler of the form; answers the dialogs and message boxes it shows.
    void Answered(frmMain form, string handler)
    {
        // The timer only ticks while messages are pumped, for instance by the modal dialog or
        // message box the handler shows.
        var timer = new Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            // ToArray takes a copy, because closing a form changes Application.OpenForms during
            // the loop.
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f != form).ToArray())
            {
                var text = f.GetType().GetField("msgbox_text", Any);
                if (text != null) { message = (string)text.GetValue(f); f.Close(); }
                else Buttons(f).FirstOrDefault(b => b.Text == "Open" || b.Text == "Save")?.PerformClick();
            }
        };
        timer.Start();
        // Handlers get a null sender, so none of them may rely on it.
        form.GetType().GetMethod(handler, Any).Invoke(form, new object[] { null, EventArgs.Empty });
        // Dialogs shown after the handler returns are no longer answered.
        timer.Stop();
    }

    /// <summary>
    /// Descends into every container, so buttons inside panels are found too.
    /// </summary>
    static Button[] Buttons(Control c) => c.Controls.Cast<Control>().SelectMany(k => (k is Button b ? new[] { b } : new Button[0]).Concat(Buttons(k))).ToArray();

    static TreeNode Root(frmMain form) => ((TreeView)M(form, "tvwData")).Nodes[0];

    /// <summary>
    /// Only direct children of the root whose Tag is the string "Table" count; property and column
    /// nodes are left out.
    /// </summary>
    static string[] Tables(frmMain form) => Root(form).Nodes.Cast<TreeNode>().Where(n => (string)n.Tag == "Table").Select(n => n.Text).ToArray();

    // Clicks a table node as the user does and returns the table the grid shows.
    static DataTable Click(frmMain form, string table)
    {
        var node = Root(form).Nodes.Cast<TreeNode>().First(n => n.Text == table);
        // The handler is called directly with the node; the table is then read from dsSource by
        // the node's text.
        form.GetType().GetMethod("tvwData_AfterSelect", Any).Invoke(form, new object[] { null, new TreeViewEventArgs(node) });
        return ((DataSet)M(form, "dsSource")).Tables[table];
    }

    static string Write(string name, string text) { var p = Path.Combine(Dir, name); File.WriteAllText(p, text); return p; }

    // A new database file (SQLite, as the program's Jet stand-in reads it) made by the given SQL.
    static string Database(string name, string sql)
    {
        var p = Path.Combine(Dir, name);
        // The file is made anew, so earlier runs leave no tables behind.
        File.Delete(p);
        using (var c = new SqliteConnection("Data Source=" + p))
        {
            c.Open();
            // The whole script runs as one command, tables and rows together.
            new SqliteCommand(sql, c).ExecuteNonQuery();
        }
        return p;
    }

    static string Zip(string name, params string[] entries)
    {
        var p = Path.Combine(Dir, name);
        File.Delete(p);
        // entries alternates entry name and content, so it must have an even count; ("a.xml",
        // "<a/>") makes one entry.
        using (var z = ZipFile.Open(p, ZipArchiveMode.Create))
            for (int i = 0; i < entries.Length; i += 2)
                using (var w = new StreamWriter(z.CreateEntry(entries[i]).Open())) w.Write(entries[i + 1]);
        return p;
    }

    static string Workbook(string name, params string[] sheets)
    {
        const string rel = "http://schemas.openxmlformats.org/officeDocument/2006/relationships";
        // For ("People", "Cities") this gives sheetId 1 and 2 with r:id r1 and r2.
        var list = string.Concat(sheets.Select((s, i) => $"<sheet name=\"{s}\" sheetId=\"{i + 1}\" r:id=\"r{i + 1}\"/>"));
        // Each rN points at sN.xml, resolved beside workbook.xml, so r1 reads xl/s1.xml.
        var rels = string.Concat(sheets.Select((s, i) => $"<Relationship Id=\"r{i + 1}\" Type=\"{rel}/worksheet\" Target=\"s{i + 1}.xml\"/>"));
        var entries = new[] {
            "_rels/.rels", $"<Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\"><Relationship Id=\"r\" Type=\"{rel}/officeDocument\" Target=\"xl/workbook.xml\"/></Relationships>",
            "xl/workbook.xml", $"<workbook xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\" xmlns:r=\"{rel}\"><sheets>{list}</sheets></workbook>",
            "xl/_rels/workbook.xml.rels", $"<Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\">{rels}</Relationships>" };
        // Every sheet gets the same cells: a header row Name, Age and one data row Ann, 31.
        var cells = "<worksheet xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\"><sheetData><row r=\"1\"><c r=\"A1\" t=\"inlineStr\"><is><t>Name</t></is></c><c r=\"B1\" t=\"inlineStr\"><is><t>Age</t></is></c></row><row r=\"2\"><c r=\"A2\" t=\"inlineStr\"><is><t>Ann</t></is></c><c r=\"B2\"><v>31</v></c></row></sheetData></worksheet>";
        return Zip(name, entries.Concat(sheets.SelectMany((s, i) => new[] { $"xl/s{i + 1}.xml", cells })).ToArray());
    }

    [Fact]
    public void ExcelWorkbookListsItsSheetsWithPropertiesAndColumns()
    {
        var path = Workbook("book.xlsx", "People", "Cities");
        var form = Open(path);
        // Sheets come back as tables with "$" added to their names.
        Assert.Equal(new[] { "People$", "Cities$" }, Tables(form).OrderByDescending(t => t));
        var people = Root(form).Nodes.Cast<TreeNode>().First(n => n.Text == "People$");
        Assert.Equal("PROPERTIES", people.Nodes[0].Text);
        // One row, because with allowHdr the first row gives the column names.
        Assert.Contains("Rows = 1", people.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
        // The first child is the PROPERTIES node and the columns follow it.
        Assert.Equal(new[] { "Name", "Age" }, people.Nodes.Cast<TreeNode>().Skip(1).Select(n => n.Text));
        Assert.StartsWith("Source: ", ((Label)M(form, "lblSource")).Text);
        Assert.Equal("Ann", Click(form, "People$").Rows[0]["Name"]);
    }

    [Fact]
    public void SheetWithSpaceInItsNamePassesTheSheetFilter()
    {
        var form = Open(Workbook("spaced.xlsx", "My Sheet", "Data"));
        // arrSheetsList keeps the names without "$" in workbook order.
        Assert.Equal(new[] { "My Sheet", "Data" }, GlobModl.arrSheetsList.Take(2));
        Assert.Equal(2, Tables(form).Length);
    }

    [Fact]
    public void AccessDatabaseListsBothTablesAndShowsRowsInEitherGrid()
    {
        var form = Open(Database("shop.accdb", "create table Customers (Id Long, Name Text(50)); insert into Customers values (1, 'Ann'), (2, 'Bob'); create table Orders (Id Long, Item Text(50))"));
        Assert.Equal(new[] { "Customers", "Orders" }, Tables(form).OrderBy(t => t));
        Assert.Equal(2, Click(form, "Customers").Rows.Count);
        // With MultipleTables the rows are shown in DataGrid1, bound through its DataMember.
        GlobModl.MultipleTables = true;
        Assert.Equal("Bob", Click(form, "Customers").Rows[1]["Name"]);
        Assert.Equal("Customers", ((DataGrid)M(form, "DataGrid1")).DataMember);
    }

    [Fact]
    public void CheckingTheRootChecksEveryTableOfTheNextSourceToo()
    {
        GlobModl.MultipleTables = true;
        var form = Open(Workbook("first.xlsx", "A"));
        Root(form).Checked = true;
        // The second workbook opens into the same window, and its root is checked again.
        Open(Workbook("second.xlsx", "B", "C"), form);
        Root(form).Checked = true;
        Assert.Equal(new[] { false, true, true }, Root(form).Nodes.Cast<TreeNode>().Select(n => n.Checked));
    }

    [Fact]
    public void CsvColumnTypesAreGuessedAsDateNumberOrText()
    {
        var form = Open(Write("people.csv", "Name,Born,Age\r\nAnn,1990-05-01,34\r\nBob,1981-12-24,43\r\n"));
        var table = Click(form, "people");
        // Born becomes DateTime and Age long, which is why 43L is compared below.
        Assert.Equal(new[] { typeof(string), typeof(DateTime), typeof(long) }, table.Columns.Cast<DataColumn>().Select(c => c.DataType));
        Assert.Equal(2, table.Rows.Count);
        Assert.Equal(43L, table.Rows[1]["Age"]);
    }

    [Fact]
    public void TabDelimitedTextWithAndWithoutHeader()
    {
        // The delimiter setting holds the word TAB rather than a tab character.
        GlobModl.DelimitedChr = "TAB";
        var path = Write("tabs.txt", "Name\tAge\r\nAnn\t34\r\nBob\tforty\r\n");
        var table = Click(Open(path), "tabs");
        Assert.Equal(new[] { "Name", "Age" }, table.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
        // "forty" stays text, and Age holds strings on both rows.
        Assert.Equal(new object[] { "Bob", "forty" }, table.Rows[1].ItemArray);
        GlobModl.allowHdr = false;
        table = Click(Open(path), "tabs");
        // Without a header the columns are named F1, F2 and the header line becomes the first of
        // three rows.
        Assert.Equal(new[] { "F1", "F2" }, table.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
        Assert.Equal(3, table.Rows.Count);
        // A .tdf file is split at its tabs whatever the delimiter setting.
        GlobModl.allowHdr = true;
        GlobModl.DelimitedChr = ";";
        table = Click(Open(Write("tabs.tdf", "Name\tAge\r\nAnn\t34\r\n")), "tabs");
        Assert.Equal(new[] { "Name", "Age" }, table.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
    }

    [Fact]
    public void PlainTextLinesLongerThanTheWordWidthAreWrappedIntoRows()
    {
        GlobModl.Delimited = false;
        GlobModl.WordWdth = 20;
        var table = Click(Open(Write("memo.txt", "one two three four five six seven\r\nend\r\n")), "memo");
        // "one two three four" has 18 characters and adding " five" would make 23, past the width
        // of 20, so the line breaks there.
        Assert.Equal(new object[] { "one two three four", "five six seven", "end" }, table.Rows.Cast<DataRow>().Select(r => r[0].ToString().Trim()));
    }

    [Fact]
    public void WordDocumentParagraphsBecomeRows()
    {
        // The second paragraph has two runs, "The " kept with its space and "end.", joined into
        // one row.
        var path = Zip("letter.docx", "word/document.xml", "<w:document xmlns:w=\"http://schemas.openxmlformats.org/wordprocessingml/2006/main\"><w:body><w:p><w:r><w:t>Dear reader,</w:t></w:r></w:p><w:p><w:r><w:t xml:space=\"preserve\">The </w:t></w:r><w:r><w:t>end.</w:t></w:r></w:p></w:body></w:document>");
        var table = Click(Open(path), "letter");
        Assert.Equal(new object[] { "Dear reader,", "The end." }, table.Rows.Cast<DataRow>().Select(r => r[0]));
    }

    [Fact]
    public void JsonFileFillsTheGridAndFileProperties()
    {
        var form = Open(Write("orders.json", "{\"order\":[{\"id\":1,\"item\":\"Pen\"},{\"id\":2,\"item\":\"Ink\"}]}"));
        // message is passed as the failure text, so a failing assert shows the box's words.
        Assert.True(message == "", message);
        Assert.Equal("File Type=JSON", Root(form).Nodes[0].Nodes[0].Text);
        Assert.Equal(2, ((DataSet)M(form, "dsSource")).Tables["order"].Rows.Count);
        GlobModl.MappMeth = 1; // elements, whatever tags and writing method earlier tests left
        GlobModl.XSD = false;
        Answered(form, "ToolStripMenuItem11_Click"); // Create XML
        Assert.True(message == "", message);
        Assert.Contains(">Ink<", File.ReadAllText(GlobModl.TempDir + "Temp.xml"));
        Answered(form, "ToolStripMenuItem10_Click"); // Create XSD
        Assert.Contains("<xs:element name=\"item\" type=\"xs:string\"", File.ReadAllText(GlobModl.TempDir + "Temp.xsd"));
        // Save Output, behind the demo check: the JSON's XML, whatever the view shows.
        GlobModl.bConsoleAppExprd = false;
        ((SaveFileDialog)M(form, "dlgSave")).InitialDirectory = Dir;
        File.Delete(Path.Combine(Dir, "orders_json.xml")); // no overwrite prompt
        // The save dialog starts in Dir and the timer clicks Save, taking the name the program
        // offers.
        Answered(form, "SaveTargetItem_Click");
        Assert.Contains(">Ink<", File.ReadAllText(Path.Combine(Dir, "orders_json.xml")));
    }

    [Fact]
    public void FileThatIsNoWorkbookShowsTheMessageAndTheProgramGoesOn()
    {
        var form = Open(Write("notabook.xlsx", "no workbook"));
        // The message box text is kept in message, and the source label goes back to plain
        // "Source".
        Assert.Equal("External table is not in the expected format.", message);
        Assert.Equal("Source", ((Label)M(form, "lblSource")).Text.Trim());
        // A new window opens a valid workbook after the failure.
        Assert.Equal(new[] { "Name", "Age" }, Click(Open(Workbook("again.xlsx", "S")), "S$").Columns.Cast<DataColumn>().Select(c => c.ColumnName));
    }

    [Fact]
    public void TableThatFailsToLoadLeavesTheTreeDrawing()
    {
        // SQLite stores the text 'soon' in the Date column, and reading that table shows a
        // message.
        var form = Open(Database("baddate.mdb", "CREATE TABLE Visits (Day Date); INSERT INTO Visits VALUES ('soon')"));
        Assert.NotEqual("", message);
        Open(Workbook("after.xlsx", "S"), form);
        // A laid-out root node has a positive height and sits at or below the top of the tree.
        Assert.True(Root(form).Bounds.Height > 0 && Root(form).Bounds.Y >= 0, "the tree is not drawn: " + Root(form).Bounds);
    }
}
