/*
 * Drives frmMain's output handlers and its BuildXml method by reflection on in-memory DataTables,
 * and checks the XML, DTD, XSD and TransX text they produce. Each test instance builds a fresh
 * frmMain and a host form, points GlobModl.TempDir at its own temp folder, and sets a fixed
 * baseline of GlobModl flags and tags before any test changes them. A test either calls Open to
 * mimic a loaded workbook and then Click on a menu handler, which writes Temp.<ext> into that
 * folder, or calls BuildXml directly with a table array and a writing method. Dispose writes the
 * GlobModl snapshot back, so settings changed by one test do not carry into the next.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using XMLConverter;
using Xunit;

// Create XML / DTD / XSD / TransX through frmMain's own handlers on a loaded source.
public class OutputTests : IDisposable
{
    /// <summary>
    /// Covers private and public members, instance and static, because the handlers, fields and
    /// properties touched here are not all public.
    /// </summary>
    const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public;
    readonly frmMain f = new frmMain();
    readonly Form host = new Form();
    /// <summary>
    /// Unique for each test instance; the trailing slash is needed because Click and TableSet build
    /// file paths by plain concatenation, as in dir + "Temp.xml".
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), "out" + Guid.NewGuid().ToString("N")) + "/";

    /// <summary>
    /// Invokes a frmMain method by name; exceptions thrown inside the method arrive wrapped in
    /// TargetInvocationException.
    /// </summary>
    static object Call(object o, string name, params object[] a) => typeof(frmMain).GetMethod(name, Any).Invoke(o, a);
    /// <summary>
    /// Tries a field first and falls back to a property, so members exposed either way, such as
    /// tvwData or DataGridView1, are read by name in the same way.
    /// </summary>
    static object Get(object o, string name) => (object)typeof(frmMain).GetField(name, Any)?.GetValue(o) ?? typeof(frmMain).GetProperty(name, Any).GetValue(o);
    static void Set(object o, string name, object v)
    {
        // Same field-then-property lookup as Get, used here for writing.
        var fi = typeof(frmMain).GetField(name, Any);
        if (fi != null) fi.SetValue(o, v); else typeof(frmMain).GetProperty(name, Any).SetValue(o, v);
    }

    /// <summary>
    /// Field initializers run before the constructor body, so this holds GlobModl's static values
    /// from before the baseline below overwrites them.
    /// </summary>
    readonly object[] saved = typeof(GlobModl).GetFields(Any).Select(x => x.GetValue(null)).ToArray();

    public OutputTests()
    {
        Directory.CreateDirectory(dir);
        GlobModl.TempDir = dir;
        // Mapping and writing method 1 are the baseline; the Theory tests set their own method.
        GlobModl.MappMeth = GlobModl.WritMeth = 1;
        GlobModl.MultipleTables = GlobModl.EmptyTags = GlobModl.EncodeLow = GlobModl.allowXSL = GlobModl.XSD = GlobModl.Scenario = false;
        GlobModl.RidDBtags = GlobModl.UTF8 = true;
        GlobModl.fType = 2;
        // Installs the default tag schema; the XML tests expect its table tag to come out as
        // <table name="Sheet1">.
        frmMain.ApplyTagsSchema("database name=\u0001SourceDBName\u0002table name=\u0003SourceTableName\u0004\u0005SourceTableName\u0006\u0007SourceColName\u0008\t\n");
    }

    public void Dispose()
    {
        // Pairs each field with its snapshot value by position and writes back only fields that
        // are neither const nor readonly, because SetValue on those would throw.
        foreach (var x in typeof(GlobModl).GetFields(Any).Zip(saved, (fi, v) => new { fi, v })) if (!x.fi.IsLiteral && !x.fi.IsInitOnly) x.fi.SetValue(null, x.v);
        host.Dispose();
        f.Dispose();
        // The recursive delete also removes everything the handlers wrote, such as Temp.* and
        // TableSet.accdb.
        Directory.Delete(dir, true);
    }

    /// <summary>
    /// Two rows: the first has an ampersand and a hyphen to test escaping, the second a null Name
    /// for the empty-tag cases and a Qty of 2 that is expected to print without decimals.
    /// </summary>
    static DataTable Sheet(string name)
    {
        var t = new DataTable(name);
        t.Columns.Add("Name");
        t.Columns.Add("Qty", typeof(double));
        t.Rows.Add("a & b-c", 1.5);
        t.Rows.Add(null, 2);
        return t;
    }

    // A source as Load_Data leaves it: the tree's root with a node per table, the tables in dsSource, the
    // first one in the grid; the grid sits on a shown form so that it counts as visible.
    void Open(params DataTable[] tables)
    {
        // strFname supplies the database tag's name, so the output shows book.xlsx.
        Set(f, "strFname", "book.xlsx");
        var ds = new DataSet();
        foreach (var t in tables) ds.Tables.Add(t);
        Set(f, "dsSource", ds);
        var tree = (TreeView)Get(f, "tvwData");
        var root = tree.Nodes.Add("book.xlsx");
        // PROPERTIES comes first, so table nodes start at index 1; the multiple-table test checks
        // Nodes[1] and Nodes[3] to get Sheet1 and Sheet3.
        root.Nodes.Add("PROPERTIES");
        foreach (var t in tables) root.Nodes.Add(t.TableName);
        // tableName follows the first table, the one the grid shows.
        GlobModl.tableName = tables[0].TableName;
        Set(f, "intSheets", tables.Length);
        var grid = (DataGridView)Get(f, "DataGridView1");
        grid.DataSource = tables[0];
        // A control has a single parent, so this moves the grid out of frmMain; host.Show() then
        // makes it visible without showing frmMain.
        host.Controls.Add(grid);
        host.Show();
    }

    string Click(string handler, string ext)
    {
        // The handler receives frmMain as sender and empty args, like a click; it writes its
        // result to Temp.<ext> in dir, which is read back.
        Call(f, handler, f, EventArgs.Empty);
        return File.ReadAllText(dir + "Temp." + ext);
    }

    [Fact]
    public void CreateXml_WritesEveryRowUnderTheConfiguredTags()
    {
        Open(Sheet("Sheet1$"));
        string xml = Click("ToolStripMenuItem11_Click", "xml");
        // The trailing $ of the sheet name is dropped from the output tag.
        Assert.Contains("<table name=\"Sheet1\">", xml);
        Assert.Contains("<Name>a &amp; b-c</Name>", xml);
        var doc = new XmlDocument();
        doc.LoadXml(xml);
        // Loading proves the text is well-formed; with RidDBtags on, the table tag is the root and
        // each of the two rows becomes a Sheet1 element under it.
        Assert.Equal(2, doc.SelectNodes("/table/Sheet1").Count);
        // The double 2 is written as 2, not 2.0.
        Assert.Contains("<Qty>2</Qty>", xml);
    }

    [Theory]
    [InlineData(1, "<Sheet1>\n    <Name>a &amp; b-c</Name>")]
    [InlineData(2, "<Sheet1 Name=\"a &amp; b-c\" Qty=\"1.5\" />")]
    [InlineData(3, "<Sheet1>a &amp; b-c</Sheet1>")]
    [InlineData(4, "<Sheet1 />")]
    public void MappingMethods(int mapp, string expected)
    {
        var t = Sheet("Sheet1$");
        // Method 3 is tested with one column, where the row element holds that single value as its
        // text.
        if (mapp == 3) t.Columns.Remove("Qty");
        GlobModl.MappMeth = mapp;
        Set(f, "strFname", "book.xlsx");
        // Going by the expected strings, mapping method 1 nests columns as child elements, 2 puts
        // them in attributes, 3 puts the single column's value in the element text, and 4 yields
        // an empty <Sheet1 /> element.
        Assert.Contains(expected, (string)Call(f, "BuildXml", new[] { t }, 1));
    }

    [Theory]
    [InlineData(1, "<table name=\"Sheet1\">")]
    [InlineData(2, "<xs:element name=\"Sheet1\"")]
    [InlineData(3, "<diffgr:diffgram")]
    [InlineData(4, "<!DOCTYPE table [")]
    [InlineData(5, "<dataset>\n  <Sheet1>")]
    public void WritingMethods(int writ, string expected)
    {
        Set(f, "strFname", "book.xlsx");
        // Going by the expected openings, writing method 1 gives the tag schema, 2 an inline XSD,
        // 3 a diffgram, 4 an internal DOCTYPE and 5 a dataset element.
        string xml = (string)Call(f, "BuildXml", new[] { Sheet("Sheet1$") }, writ);
        Assert.Contains(expected, xml);
        // Only method 4 carries its own DTD, so only that output can be validated as it stands.
        if (writ == 4) Validate(xml);
    }

    [Fact]
    public void MultipleTables_OnlyTheCheckedOnes()
    {
        GlobModl.MultipleTables = true;
        Open(Sheet("Sheet1$"), Sheet("Sheet2$"), Sheet("Sheet3$"));
        var root = ((TreeView)Get(f, "tvwData")).Nodes[0];
        // Index 0 is PROPERTIES, so 1 and 3 are Sheet1 and Sheet3; Sheet2 stays unchecked and must
        // appear in neither output.
        root.Nodes[1].Checked = root.Nodes[3].Checked = true;
        string xml = Click("ToolStripMenuItem11_Click", "xml");
        // With MultipleTables on, a database tag named after strFname wraps the tables, even
        // though RidDBtags is on.
        Assert.Contains("<database name=\"book.xlsx\">", xml);
        Assert.Contains("<table name=\"Sheet1\">", xml);
        Assert.Contains("<table name=\"Sheet3\">", xml);
        Assert.DoesNotContain("Sheet2", xml);
        // The same checked nodes decide which tables the XSD handler writes to Temp.xsd.
        string xsd = Click("ToolStripMenuItem10_Click", "xsd");
        Assert.Contains("<xs:element name=\"Sheet3\">", xsd);
        Assert.DoesNotContain("Sheet2", xsd);
    }

    [Theory]
    [InlineData(1)]
    [InlineData(2)]
    public void CreateDtd_ValidatesTheXmlOfTheSameSettings(int mapp)
    {
        GlobModl.MappMeth = mapp;
        // EmptyTags writes the null Name of row two as a tag, so the DTD must also allow that case
        // for both mappings.
        GlobModl.EmptyTags = true;
        Open(Sheet("Sheet1$"));
        string xml = Click("ToolStripMenuItem11_Click", "xml");
        string dtd = Click("ToolStripMenuItem9_Click", "dtd");
        // Splices the generated DTD in as an internal subset before the root table element and
        // parses the result with DTD validation; any mismatch throws from Validate.
        Validate(xml.Replace("<table name", "<!DOCTYPE table [\n" + dtd + "]>\n<table name"));
    }

    [Fact]
    public void CreateXsd_OneElementPerColumnWithItsType()
    {
        Open(Sheet("Sheet1$"));
        string xsd = Click("ToolStripMenuItem10_Click", "xsd");
        Assert.Contains("<xs:element name=\"Sheet1\"", xsd);
        // The text column is typed string and the double column double, each optional through
        // minOccurs 0.
        Assert.Contains("<xs:element name=\"Name\" type=\"xs:string\" minOccurs=\"0\" />", xsd);
        Assert.Contains("<xs:element name=\"Qty\" type=\"xs:double\" minOccurs=\"0\" />", xsd);
    }

    [Fact]
    public void CreateTransXSchema_TableColumnsAndRowsUnderTheTransXTags()
    {
        // Stores a TransX tags schema in the program's settings before the TransX handler reads
        // it; the expected output shows its row and col name tags.
        Interaction("TransX tags Schema", "database name=\u0001SourceDBName\u0002table name=\u0003SourceTableName\u0004row\u0005\u0006col name=\u0007SourceColName\u0008\t\n");
        Open(Sheet("Sheet1$"));
        string xml = Click("ToolStripMenuItem19_Click", "xml");
        // With no TransX settings, the output has an empty lookup-key, a columns list typed string
        // and number, then the dataset rows.
        Assert.Contains("<lookup-key/>\n<columns>\n    <column name=\"Name\" type=\"string\" />\n    <column name=\"Qty\" type=\"number\" />\n</columns>\n<dataset>\n  <row>\n    <col name=\"Name\">a &amp; b-c</col>", xml);
        // After it runs, the handler leaves the end table tag as table and WritMeth back at 1.
        Assert.Equal("table", GlobModl.tagEndTable);
        Assert.Equal(1, GlobModl.WritMeth);
    }

    [Fact]
    public void TransXTypes_TheConsolesNamesForTheColumnTypes()
    {
        // The console codes a column's type by XlsColDataType; unsigned and signed-byte columns are numbers.
        var t = new DataTable("Sheet1$");
        // Each column is named after its type, so the expected list below can take both the name
        // and the TransX type from one string.
        foreach (var type in new[] { typeof(uint), typeof(sbyte), typeof(byte), typeof(DateTime), typeof(bool), typeof(Guid), typeof(TimeSpan), typeof(decimal), typeof(char) })
            t.Columns.Add(type.Name, type);
        Set(f, "strFname", "book.xlsx");
        string xml = (string)Call(f, "BuildXml", new[] { t }, 5);
        // Builds the exact expected columns block in column order, one line indented by four
        // spaces per column.
        Assert.Contains("<columns>\n" + string.Concat(new[] { "UInt32 number", "SByte number", "Byte byte", "DateTime date", "Boolean logical", "Guid guid", "TimeSpan time", "Decimal decimal", "Char string" }
            .Select(c => "    <column name=\"" + c.Split(' ')[0] + "\" type=\"" + c.Split(' ')[1] + "\" />\n")) + "</columns>", xml);
    }

    [Fact]
    public void Tags_FromTheSettings()
    {
        // Workbook and worksheet tags with a type attribute per column; RidDBtags off keeps the
        // database tag, EmptyTags writes the null Name as a self-closed tag, and EncodeLow escapes
        // the hyphen as &#45;.
        frmMain.ApplyTagsSchema("workbook name=\u0001SourceDBName\u0002worksheet name=\u0003SourceTableName\u0004\u0005SourceTableName\u0006\u0007SourceColName\u0008type=ColumnDataType\t\n");
        GlobModl.EmptyTags = GlobModl.EncodeLow = true;
        GlobModl.RidDBtags = false;
        Set(f, "strFname", "book.xlsx");
        // The space in the sheet name stays in the worksheet attribute, while the row element name
        // gets an underscore instead.
        string xml = (string)Call(f, "BuildXml", new[] { Sheet("Sheet 1$") }, 1);
        Assert.Contains("<workbook name=\"book.xlsx\">\n<worksheet name=\"Sheet 1\">\n  <Sheet_1>\n    <Name type=\"String\">a &amp; b&#45;c</Name>", xml);
        Assert.Contains("<Name type=\"String\" />", xml);
        Assert.Contains("</Sheet_1>\n</worksheet>\n</workbook>", xml);
    }

    [Fact]
    public void XsdMapped_FollowsTheSchemaNames()
    {
        // With XSD on, the Create XML handler opens frmXSD modally to pick a mapping schema before
        // writing.
        GlobModl.XSD = true;
        Open(Sheet("Sheet1$"));
        var map = new DataSet("Inventory");
        var item = map.Tables.Add("Item");
        item.Columns.Add("Name");
        item.Columns.Add("Note");
        // Name matches a source column and takes the source values; Note has no source column and
        // keeps the map's "none" in the expected output.
        item.Rows.Add("", "none");
        EventHandler ok = null;
        // Click blocks while the dialog is modal, but Idle fires inside that dialog's message
        // loop, so this handler finds the dialog, gives it the map and presses OK from within.
        ok = (s, e) =>
        {
            var dlg = Application.OpenForms.OfType<frmXSD>().FirstOrDefault();
            if (dlg == null) return;
            // Unhooked before acting, so later Idle events cannot press OK again or touch other
            // tests.
            Application.Idle -= ok;
            dlg.XMLTrVw.DataSet = map;
            typeof(frmXSD).GetMethod("btnOk_Click", Any).Invoke(dlg, new object[] { dlg, EventArgs.Empty });
        };
        Application.Idle += ok;
        string xml = Click("ToolStripMenuItem11_Click", "xml");
        // The mapped XML may have CRLF line ends, so carriage returns are removed before the
        // comparison.
        Assert.Contains("<Inventory>\n  <Item>\n    <Name>a &amp; b-c</Name>\n    <Note>none</Note>\n  </Item>", xml.Replace("\r", ""));
    }

    [Fact]
    public void XsdSample_LeavesTheDateAndNumberFieldsBlank()
    {
        // A schema with a dateTime element and an int element, both required.
        File.WriteAllText(dir + "dated.xsd", "<xs:schema xmlns:xs=\"http://www.w3.org/2001/XMLSchema\"><xs:element name=\"Orders\"><xs:complexType><xs:sequence>" +
            "<xs:element name=\"Day\" type=\"xs:dateTime\"/><xs:element name=\"Qty\" type=\"xs:int\"/></xs:sequence></xs:complexType></xs:element></xs:schema>");
        using (var dlg = new frmXSD())
        {
            // SetXSDString returns the path of a generated sample XML, which is then read.
            string sample = File.ReadAllText((string)typeof(frmXSD).GetMethod("SetXSDString", Any).Invoke(dlg, new object[] { dir + "dated.xsd" }));
            Assert.Contains("<Day></Day>", sample);
            Assert.Contains("<Qty></Qty>", sample);
        }
    }

    [Fact]
    public void AllowXsl_StylesheetBesideTheXmlShowsEveryValue()
    {
        GlobModl.allowXSL = true;
        Open(Sheet("Sheet1$"));
        // With allowXSL on, the XML refers to Temp.xsl, which is written to the same folder.
        Assert.Contains("<?xml-stylesheet type=\"text/xsl\" href=\"Temp.xsl\"?>", Click("ToolStripMenuItem11_Click", "xml"));
        var xslt = new System.Xml.Xsl.XslCompiledTransform();
        xslt.Load(dir + "Temp.xsl");
        var html = new StringWriter();
        // Applies that stylesheet to the saved XML; the HTML cells must hold both the escaped text
        // and the Qty of 2.
        xslt.Transform(dir + "Temp.xml", null, html);
        Assert.Contains("a &amp; b-c</td>", html.ToString());
        Assert.Contains(">2</td>", html.ToString());
    }

    [Fact]
    public void Scenario_NestsTheColumnsAsItsSettingsSay()
    {
        // The scenario settings (ScnrSets) in the program's TableSet.accdb, written through its own OleDb.
        GlobModl.AppPath = dir;
        // strPath together with the table name selects the ScnrSets rows below.
        GlobModl.strPath = "/data/book.xlsx";
        // Row 1 renames Name to Person at level 1; row 2 puts Qty at level 2 as Amount inside
        // Stock, wraps it in a Stocks rows tag and appends the suffix " kg".
        TableSet(
            "create table ScnrSets (fileName Text, tableName Text, ColIdx Long, Lvl Text, ColumnName Text, TagName Text, SubTagName Text, RowFlag YesNo, RowsTagName Text, ColDataType Text, Prefix Text, Suffix Text)",
            "insert into ScnrSets values ('/data/book.xlsx', 'Sheet1$', 1, '1', 'Name', 'Person', '', 0, '', 'String', '', '')",
            "insert into ScnrSets values ('/data/book.xlsx', 'Sheet1$', 2, '2', 'Qty', 'Amount', 'Stock', 1, 'Stocks', 'Double', '', ' kg')");
        GlobModl.Scenario = true;
        Open(Sheet("Sheet1$"));
        string xml = Click("ToolStripMenuItem11_Click", "xml");
        // The second row's null Name still yields an empty Person tag.
        Assert.Contains("<Sheet1>\n    <Person>a &amp; b-c</Person>\n    <Stocks>\n    <Stock>\n      <Amount>1.5 kg</Amount>\n    </Stock>\n    </Stocks>\n  </Sheet1>\n  <Sheet1>\n    <Person />", xml);
    }

    [Fact]
    public void SetTransX_ColumnsFromTheSetsSettings()
    {
        // The TransX settings (Sets) of the table, keyed by its name with "$" in double quotes.
        GlobModl.AppPath = dir;
        GlobModl.strPath = "/data/book.xlsx";
        // tableName holds the quoted name, "Sheet1$"; Name is marked as the lookup key, and Qty
        // has the constant 0 and a Null LookUpKey.
        TableSet(
            "create table Sets (fileName Text, tableName Text, ColumnName Text, Type Text, Constant Text, Virtual Text, Translate_ Text, LookUpKey Double, Query Memo)",
            "insert into Sets values ('/data/book.xlsx', '\"Sheet1$\"', 'Name', 'string', '', '', '', 1, '')",
            "insert into Sets values ('/data/book.xlsx', '\"Sheet1$\"', 'Qty', 'number', '0', '', '', Null, '')");
        GlobModl.SetTransX = true;
        Set(f, "strFname", "book.xlsx");
        string xml = (string)Call(f, "BuildXml", new[] { Sheet("Sheet1$") }, 5);
        // These columns are indented with tabs, while the TransX output without settings uses four
        // spaces.
        Assert.Contains("<lookup-key>\n\t<column name=\"Name\" />\n</lookup-key>\n<columns>\n\t<column name=\"Name\" type=\"string\" />\n\t<column name=\"Qty\" type=\"number\" constant=\"0\" />\n</columns>\n<dataset>", xml);
    }

    // Runs statements on the program's TableSet.accdb in dir, through the program's own OleDb.
    void TableSet(params string[] sqls)
    {
        // Writes a zero-length TableSet.accdb, replacing any earlier one, before the connection
        // opens it.
        File.WriteAllBytes(dir + "TableSet.accdb", new byte[0]);
        var asm = typeof(frmMain).Assembly;
        // Types are looked up by name in frmMain's assembly, so the program's own OleDb classes
        // are used rather than the framework's.
        var con = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbConnection"), "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + dir + "TableSet.accdb");
        con.GetType().GetMethod("Open").Invoke(con, null);
        foreach (string sql in sqls)
        {
            var cmd = Activator.CreateInstance(asm.GetType("System.Data.OleDb.OleDbCommand"), sql, con);
            // Statements run in the order given on the single connection, so each create must come
            // before its inserts.
            cmd.GetType().GetMethod("ExecuteNonQuery").Invoke(cmd, null);
        }
        con.GetType().GetMethod("Close").Invoke(con, null);
    }

    /// <summary>
    /// Writes to the XMLtagsSchemas section of the program's Visual Basic settings store in the
    /// current user's registry.
    /// </summary>
    static void Interaction(string key, string value) => Microsoft.VisualBasic.Interaction.SaveSetting("XMLConverter", "XMLtagsSchemas", key, value);

    static void Validate(string xml)
    {
        // DTD processing must be switched on and validation set to DTD; by default the reader
        // refuses a DOCTYPE.
        var settings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Parse, ValidationType = ValidationType.DTD };
        // Every validation event, warning or error, is thrown, so the test fails at the first one.
        settings.ValidationEventHandler += (s, e) => throw e.Exception;
        // Reads to the end, because validation happens only as the reader advances.
        using (var r = XmlReader.Create(new StringReader(xml), settings)) while (r.Read()) { }
    }
}
