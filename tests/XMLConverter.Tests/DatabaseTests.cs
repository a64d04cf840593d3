using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using XMLConverter;
using Xunit;

// File > Connect to Database as frmMain joins it: the dialog is answered, the tree's nodes are
// selected, the Script tab's button and the tree's menu items are clicked. The Oracle and SQL Server
// files are SQLite files (the stand-in's servers); MySQL is a MariaDB this test starts.
public class DatabaseTests : IDisposable
{
    /// <summary>
    /// Instance members of any visibility, used to reach frmMain's private handlers and every
    /// string field of a dialog.
    /// </summary>
    const BindingFlags BF = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
    static readonly string ProgramDir = Path.GetDirectoryName(typeof(frmMain).Assembly.Location) + Path.DirectorySeparatorChar;
    /// <summary>
    /// A fresh folder for each test instance, since xUnit makes one instance per test, so files
    /// such as ora.db never clash; it ends with a separator so that file names are appended
    /// directly.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), "dbtest" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
    /// <summary>
    /// One entry per modal dialog met, written as "Type|Title|string fields…", which the tests
    /// search with Contains or StartsWith.
    /// </summary>
    readonly List<string> seen = new List<string>();
    /// <summary>
    /// Answers for the coming modal dialogs, used in the order the dialogs open; a dialog met while
    /// the queue is empty is simply closed.
    /// </summary>
    readonly Queue<Action<Form>> replies = new Queue<Action<Form>>();
    /// <summary>
    /// A WinForms timer, so Tick runs on the UI thread and keeps firing inside a dialog's modal
    /// message loop; this is how dialogs opened by a blocking click get answered.
    /// </summary>
    readonly Timer timer = new Timer { Interval = 100 };
    readonly frmMain main;

    public DatabaseTests()
    {
        Directory.CreateDirectory(dir);
        // Set before frmMain is made, so the program works from the test assembly's folder, where
        // the MySQL test also expects TableSet.accdb.
        GlobModl.AppPath = ProgramDir;
        // Modal dialogs are noted (type, title, text) and answered in turn; unasked ones are closed.
        var busy = new HashSet<Form>();
        timer.Tick += (s, e) =>
        {
            // busy keeps a dialog whose answer is still waiting to run from being noted and
            // answered again on a later tick.
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal && !busy.Contains(f)).ToList())
            {
                // Every string field's value is joined in after the title, so a test can match
                // text the dialog holds in a field as well as in its caption.
                seen.Add(f.GetType().Name + "|" + f.Text + "|" + string.Join("|", f.GetType().GetFields(BF).Where(x => x.FieldType == typeof(string)).Select(x => x.GetValue(f))));
                busy.Add(f);
                // Posted, so that a dialog the answer opens is met by the next tick.
                Action<Form> answer = replies.Count > 0 ? replies.Dequeue() : (x => x.Close());
                f.BeginInvoke((Action)(() => { answer(f); busy.Remove(f); }));
            }
        };
        // Started before frmMain exists, so a dialog shown while the form is made or shown is met
        // as well.
        timer.Start();
        main = new frmMain();
        main.Show();
        GlobModl.bConsoleApp = true;
        GlobModl.bConsoleAppExprd = false;
        GlobModl.MultipleTables = false;
        GlobModl.dbSaveInfo = false;
    }

    public void Dispose()
    {
        // The timer stops first so no tick runs while frmMain is disposed; an IOException from the
        // delete, such as one from a file still open, leaves the folder behind instead of failing
        // the test.
        timer.Dispose();
        main.Dispose();
        try { Directory.Delete(dir, true); } catch (IOException) { }
    }

    // SQL on a SQLite file through the program's own OleDb stand-in (the test also sees the
    // framework's type of that name, hence reflection).
    static object Sql(string file, params string[] statements)
    {
        Assembly a = typeof(frmMain).Assembly;
        Type conType = a.GetType("System.Data.OleDb.OleDbConnection"), cmdType = a.GetType("System.Data.OleDb.OleDbCommand");
        object con = Activator.CreateInstance(conType, "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + file);
        conType.GetMethod("Open").Invoke(con, null);
        object result = null;
        foreach (string sql in statements)
        {
            // Every statement goes through ExecuteReader, DDL and inserts included.
            object reader = cmdType.GetMethod("ExecuteReader").Invoke(Activator.CreateInstance(cmdType, sql, con), null);
            Type rt = reader.GetType();
            // Only the first column of the first row is kept, and each statement overwrites it.
            // The call therefore returns the last statement's first value, or null when that
            // statement gives no row; SQLite counts come back as long, hence 0L and 1L in the
            // tests.
            result = (bool)rt.GetMethod("Read").Invoke(reader, null) ? rt.GetMethod("GetValue").Invoke(reader, new object[] { 0 }) : null;
            rt.GetMethod("Close").Invoke(reader, null);
        }
        conType.GetMethod("Close").Invoke(con, null);
        return result;
    }

    string Oracle()
    {
        string file = dir + "ora.db";
        // A zero-byte file, which SQLite opens as a new empty database.
        File.WriteAllBytes(file, new byte[0]);
        // The file's all_synonyms and all_source tables are read by ServerCatalog in place of its
        // empty views. They give SCOTT the synonym STAFF for EMP and the two-line procedure
        // RAISE_SAL.
        Sql(file, "CREATE TABLE DEPT (DEPTNO NUMBER(2) NOT NULL PRIMARY KEY, DNAME VARCHAR2(14), LOC VARCHAR2(13))",
            "CREATE TABLE EMP (EMPNO NUMBER(4) NOT NULL PRIMARY KEY, ENAME VARCHAR2(10), SAL NUMBER(7,2), DEPTNO NUMBER(2) REFERENCES DEPT(DEPTNO))",
            "CREATE INDEX EMP_ENAME_IX ON EMP (ENAME)",
            "INSERT INTO DEPT VALUES (10,'ACCOUNTING','NEW YORK'),(20,'RESEARCH','DALLAS')",
            "INSERT INTO EMP VALUES (7782,'CLARK',2450,10),(7369,'SMITH',800,20)",
            "CREATE VIEW EMP_DEPT AS select e.ENAME, d.DNAME from EMP e, DEPT d where e.DEPTNO = d.DEPTNO",
            "CREATE TRIGGER EMP_BI BEFORE INSERT ON EMP FOR EACH ROW BEGIN SELECT RAISE(ABORT, 'negative') WHERE NEW.SAL < 0; END",
            "CREATE TABLE all_synonyms (OWNER VARCHAR2(30), SYNONYM_NAME VARCHAR2(30), TABLE_OWNER VARCHAR2(30), TABLE_NAME VARCHAR2(30), DB_LINK VARCHAR2(128))",
            "INSERT INTO all_synonyms VALUES ('SCOTT','STAFF','SCOTT','EMP',NULL)",
            "CREATE TABLE all_source (OWNER VARCHAR2(30), NAME VARCHAR2(30), TYPE VARCHAR2(12), LINE NUMBER, TEXT VARCHAR2(4000))",
            "INSERT INTO all_source VALUES ('SCOTT','RAISE_SAL','PROCEDURE',1,'PROCEDURE RAISE_SAL IS '),('SCOTT','RAISE_SAL','PROCEDURE',2,'BEGIN NULL; END;')");
        return file;
    }

    // File > Connect to Database with the dialog filled in as a user does.
    void Connect(Func<frmOpenDB, RadioButton> type, string user, string password, string db, string catalog = "", Action<Form> then = null)
    {
        // Queued before the menu click, because the dialog opens and blocks inside that click.
        replies.Enqueue(f =>
        {
            var d = (frmOpenDB)f;
            type(d).Checked = true;
            d.txbxUserName.Text = user;
            d.txbxPassword.Text = password;
            d.txbxConnStr.Text = db;
            d.txbxInitCtlg.Text = catalog;
            d.btnOk.PerformClick();
            // If OK left the dialog up, it is closed so that the click can return.
            if (d.Visible) d.Close();
        });
        // then answers the next dialog after frmOpenDB, such as the connection error box.
        if (then != null) replies.Enqueue(then);
        // ToolStripMenuItem30 is File > Connect to Database; this returns once the dialog and any
        // boxes answered from the queue have closed.
        main.ToolStripMenuItem30.PerformClick();
    }

    TreeNode Node(params string[] path)
    {
        // Paths start below the root node; First throws when a text is not found, which fails the
        // test at that step.
        TreeNodeCollection nodes = main.tvwData.Nodes[0].Nodes;
        TreeNode node = null;
        foreach (string p in path)
        {
            node = nodes.Cast<TreeNode>().First(n => n.Text == p);
            nodes = node.Nodes;
        }
        return node;
    }

    static string[] Texts(TreeNode node) => node.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray();

    /// <summary>
    /// OnClick raises Click whether or not the control can be selected, whereas Button.PerformClick
    /// does nothing for a button that is hidden or disabled, as a button on a tab not shown is.
    /// </summary>
    static void Click(Control c) => typeof(Control).GetMethod("OnClick", BF).Invoke(c, new object[] { EventArgs.Empty });

    [Fact]
    public void OracleTreeListsTablesSynonymsViewsProceduresAndTriggers()
    {
        Connect(d => d.rbOracle, "scott", "tiger", Oracle());

        // The user name comes back upper-cased as the owner, appended after the file path.
        Assert.Equal("Source: Oracle - " + dir + "ora.db.SCOTT", main.lblSource.Text);
        // all_synonyms and all_source are tables in the file yet are not listed, because
        // all_tables leaves out every name of ServerCatalog's views.
        Assert.Equal(new[] { "DEPT", "EMP" }, Texts(Node("Tables")));
        Assert.Equal(new[] { "Fields", "Constraints", "Indexes", "Properties" }, Texts(Node("Tables", "EMP")));
        Assert.Equal(new[] { "STAFF" }, Texts(Node("Synonyms")));
        Assert.Equal(new[] { "EMP_DEPT" }, Texts(Node("Views")));
        // The view text is whatever follows the first " AS " of its CREATE statement.
        Assert.Equal("select e.ENAME, d.DNAME from EMP e, DEPT d where e.DEPTNO = d.DEPTNO", GlobModl.arrViewText[0]);
        Assert.Equal(new[] { "RAISE_SAL" }, Texts(Node("Stored Procedures")));
        // RAISE_SAL's two all_source lines end up joined into one text.
        Assert.Equal("PROCEDURE RAISE_SAL IS BEGIN NULL; END;", GlobModl.arrProcText[1]);
        Assert.Contains("Event: INSERT", Texts(Node("Triggers", "EMP_BI")));
        Assert.StartsWith("BEGIN SELECT RAISE", GlobModl.arrTrggText[0]);
    }

    [Fact]
    public void EmptyUserNameGetsTheDialogsConnectionError()
    {
        // The second reply closes the error box with OK.
        Connect(d => d.rbOracle, "", "", Oracle(), "", f => f.DialogResult = DialogResult.OK);

        Assert.Contains(seen, s => s.Contains("Connection Error") && s.Contains("ORA-01017"));
        // A failed connect leaves the tree without any node.
        Assert.Equal(0, main.tvwData.Nodes.Count);
    }

    [Fact]
    public void OracleDetailNodesAreBehindTheDemoCheck()
    {
        Connect(d => d.rbOracle, "scott", "tiger", Oracle());
        // With this flag raised, opening a detail node shows frmRegister and leaves the node
        // empty.
        GlobModl.bConsoleAppExprd = true;
        main.tvwData.SelectedNode = Node("Tables", "EMP");
        main.tvwData.SelectedNode = Node("Tables", "EMP", "Fields");
        Assert.Contains(seen, s => s.StartsWith("frmRegister"));
        Assert.Empty(Node("Tables", "EMP", "Fields").Nodes);
        Assert.True(main.tvwData.Focus()); // the user goes on in the tree: the focus leaves the old-style grid

        GlobModl.bConsoleAppExprd = false;
        // Each detail node is filled when it is selected.
        foreach (string n in new[] { "Constraints", "Indexes", "Properties", "Fields" })
            main.tvwData.SelectedNode = Node("Tables", "EMP", n);
        Assert.Equal(new[] { "EMPNO", "ENAME", "SAL", "DEPTNO" }, Texts(Node("Tables", "EMP", "Fields")));
        // ConstraintTypeName's names are hidden strings, left empty.
        Assert.Contains(" : PK_EMP", Texts(Node("Tables", "EMP", "Constraints")));
        // FK_EMP_0 is the name ServerCatalog builds from the table and the foreign key's id 0.
        Assert.Contains("Related constraint = PK_DEPT into DEPT", Texts(Node("Tables", "EMP", "Constraints", " : FK_EMP_0")));
        Assert.Contains("Column names = ENAME", Texts(Node("Tables", "EMP", "Indexes", "EMP_ENAME_IX")));
        // EMP has 4 columns and 2 rows as the file holds them.
        Assert.Equal(new[] { "Columns = 4", "Rows = 2" }, Texts(Node("Tables", "EMP", "Properties")));
        main.tvwData.SelectedNode = Node("Triggers", "EMP_BI");
        Assert.StartsWith("BEGIN SELECT RAISE", main.rchScript.Text);
    }

    [Fact]
    public void OracleRowsShowRunAndViewSave()
    {
        string file = Oracle();
        Connect(d => d.rbOracle, "scott", "tiger", file);
        main.tvwData.SelectedNode = Node("Tables", "DEPT");
        // The empty new row the grid offers for input is not counted.
        Assert.Equal(2, main.DataGridView1.Rows.Cast<DataGridViewRow>().Count(r => !r.IsNewRow));
        Assert.Equal("SELECT * FROM DEPT", main.rchScript.Text);
        main.tvwData.SelectedNode = Node("Synonyms", "STAFF");
        // The synonym's view over EMP gives EMP's rows, with CLARK first as inserted.
        Assert.Equal("CLARK", main.DataGridView1.Rows[0].Cells["ENAME"].Value);

        GlobModl.bConsoleAppExprd = true;
        // With the flag raised, running the script shows frmRegister.
        Click(main.btnScript);
        Assert.Contains(seen, s => s.StartsWith("frmRegister"));
        GlobModl.bConsoleAppExprd = false;
        main.rchScript.Text = "SELECT DNAME FROM DEPT WHERE DEPTNO = 20";
        Click(main.btnScript);
        Assert.Equal("RESEARCH", main.DataGridView1.Rows[0].Cells[0].Value);

        main.tvwData.SelectedNode = Node("Views", "EMP_DEPT");
        // On a view node the button saves the script as the view's new text.
        Assert.Equal("Save", main.btnScript.Text);
        main.rchScript.Text = "select ENAME from EMP where SAL > 1000";
        Click(main.btnScript);
        // The saved view keeps only rows with SAL over 1000: CLARK (2450), not SMITH (800).
        Assert.Equal("CLARK", Sql(file, "select * from EMP_DEPT"));
    }

    [Fact]
    public void OracleCellEditAndDeleteChangeTheFile()
    {
        string file = Oracle();
        Connect(d => d.rbOracle, "scott", "tiger", file);
        // With MultipleTables set, rows go to the old-style DataGrid1, whose edits are written
        // back to the file.
        GlobModl.MultipleTables = true;
        main.tvwData.SelectedNode = Node("Tables", "EMP");
        DataGrid grid = main.DataGrid1;
        // DataGridCell takes the row, then the column: row 0 is EMPNO 7782 and column 1 is ENAME.
        grid.CurrentCell = new DataGridCell(0, 1);
        // The apostrophe in O'KING must reach the file intact.
        grid[0, 1] = "O'KING";
        // Moving to another cell commits the edit; row 1 is SMITH, the row the Delete key then
        // removes.
        grid.CurrentCell = new DataGridCell(1, 1);
        Assert.Equal("O'KING", Sql(file, "select ENAME from EMP where EMPNO = 7782"));

        replies.Enqueue(f => f.DialogResult = DialogResult.OK);
        // The handler is private, so the Delete key reaches it by reflection; the queued OK
        // answers the confirmation.
        typeof(frmMain).GetMethod("DataGrid1_KeyDown", BF).Invoke(main, new object[] { grid, new KeyEventArgs(Keys.Delete) });
        Assert.Contains(seen, s => s.Contains("Would you like to delete this record?"));
        Assert.Null(Sql(file, "select ENAME from EMP where EMPNO = 7369"));

        // A date with its time, edited where the culture writes the time with AM/PM.
        var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
        // en-US writes 15:04:05 as 3:04:05 PM, so the stored time shows whether the afternoon hour
        // survives the round trip.
        System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("en-US");
        try
        {
            Sql(file, "CREATE TABLE HOL (DAY DATE, NAME VARCHAR2(20))", "INSERT INTO HOL VALUES ('2024-01-01 00:00:00', 'New Year')");
            // Connecting again lists HOL, which was made after the first connect.
            Connect(d => d.rbOracle, "scott", "tiger", file);
            main.tvwData.SelectedNode = Node("Tables", "HOL");
            grid.CurrentCell = new DataGridCell(0, 0);
            grid[0, 0] = new DateTime(2024, 1, 15, 15, 4, 5);
            grid.CurrentCell = new DataGridCell(0, 1);
        }
        finally
        {
            // Restored even when a step throws, so later tests keep their culture.
            System.Threading.Thread.CurrentThread.CurrentCulture = culture;
        }
        Assert.Equal(new DateTime(2024, 1, 15, 15, 4, 5), Sql(file, "select DAY from HOL"));
    }

    [Fact]
    public void CreateViewAndDropTableFromTheTreeMenu()
    {
        string file = Oracle();
        Connect(d => d.rbOracle, "scott", "tiger", file);
        Assert.Contains(main.mnuDeleteTable, main.tvwData.ContextMenuStrip.Items.Cast<ToolStripItem>());

        // Fills the name box of the dialog the menu opens and presses its accept button.
        replies.Enqueue(f => { f.Controls.OfType<TextBox>().First().Text = "dnames"; ((Button)f.AcceptButton).PerformClick(); });
        main.mnuCreateView.PerformClick();
        // The view name comes back upper-cased.
        Assert.Equal("New View - DNAMES", main.lblScript.Text);
        main.rchScript.Text = "select DNAME from DEPT";
        Click(main.btnScript);
        Assert.Equal("ACCOUNTING", Sql(file, "select * from DNAMES"));

        main.tvwData.SelectedNode = Node("Tables", "EMP");
        // The drop asks twice, and both are answered Yes.
        replies.Enqueue(f => f.DialogResult = DialogResult.Yes);
        replies.Enqueue(f => f.DialogResult = DialogResult.Yes);
        main.mnuDeleteTable.PerformClick();
        Assert.Equal(0L, Sql(file, "select count(*) from sqlite_master where name = 'EMP'"));
        Assert.Equal(new[] { "DEPT" }, Texts(Node("Tables")));
    }

    [Fact]
    public void SqlServerTreeFieldsAndViewSave()
    {
        string file = dir + "mss.db";
        File.WriteAllBytes(file, new byte[0]);
        Sql(file, "CREATE TABLE Customers (CustomerID int NOT NULL, Name varchar(40))", "CREATE TABLE Orders (OrderID int, CustomerID int, Amount money)",
            "INSERT INTO Customers VALUES (1,'Alfreds'),(2,'Bottom')", "INSERT INTO Orders VALUES (100,1,25.5),(101,2,12)",
            "CREATE VIEW CustOrders AS select c.Name, o.Amount from Customers c, Orders o where c.CustomerID = o.CustomerID");
        // The catalog box gets the database name Shop; unlike Oracle, the tree keeps the tables'
        // own case.
        Connect(d => d.rbSQLServer, "sa", "pw", file, "Shop");

        Assert.Equal(new[] { "Customers", "Orders" }, Texts(Node("Tables")));
        main.tvwData.SelectedNode = Node("Tables", "Customers", "Fields");
        Assert.Equal(new[] { "CustomerID", "Name" }, Texts(Node("Tables", "Customers", "Fields")));
        main.tvwData.SelectedNode = Node("Views", "CustOrders");
        // A SQL Server view is offered as an ALTER VIEW script.
        Assert.StartsWith("ALTER VIEW CustOrders AS select", main.rchScript.Text);
        // Only the order of 25.5 passes Amount > 20, so the view gives the single row Alfreds.
        main.rchScript.Text += " and o.Amount > 20";
        Click(main.btnScript);
        Assert.Equal("Alfreds", Sql(file, "select Name from CustOrders"));
        Assert.Equal(1L, Sql(file, "select count(*) from CustOrders"));

        // The view, dropped elsewhere, is made again from its node: its stored text is then an ALTER.
        Sql(file, "DROP VIEW CustOrders");
        main.rchScript.Text = "CREATE VIEW CustOrders AS select c.Name, o.Amount from Customers c, Orders o where c.CustomerID = o.CustomerID";
        // Run from the view's node, a CREATE script makes the view again with both rows.
        Click(main.btnScript);
        Assert.Equal(2L, Sql(file, "select count(*) from CustOrders"));
        Assert.StartsWith("ALTER VIEW CustOrders AS select", GlobModl.arrViewText[0]);
    }

    [Fact]
    public void MySqlShowsViewsStoredInTableSetAndRefusesAWrongPassword()
    {
        string data = dir + "mdb", sock = dir + "m.sock";
        // Makes a fresh data folder under dir; the redirected output is not read.
        Process.Start(new ProcessStartInfo("mariadb-install-db", "--no-defaults --datadir=" + data + " --user=root") { UseShellExecute = false, RedirectStandardOutput = true }).WaitForExit();
        // With networking off, the server listens only on the socket file in dir.
        Process server = Process.Start(new ProcessStartInfo("mariadbd", "--no-defaults --datadir=" + data + " --socket=" + sock + " --skip-networking --user=root") { UseShellExecute = false, RedirectStandardError = true });
        try
        {
            Process client = null;
            // Up to 100 tries 200 ms apart, about 20 seconds in all, until the client's setup
            // statements succeed while the server is still starting.
            for (int i = 0; i < 100 && (client == null || client.ExitCode != 0); i++)
            {
                System.Threading.Thread.Sleep(200);
                // Creates database shop, user conv with password pw1, and a table pens holding one
                // row.
                client = Process.Start(new ProcessStartInfo("mariadb", "--no-defaults -S " + sock + " -u root -e \"create database shop; create user conv@localhost identified by 'pw1'; grant all on shop.* to conv@localhost; create table shop.pens (name text); insert into shop.pens values ('Quill')\"") { UseShellExecute = false, RedirectStandardError = true });
                client.WaitForExit();
            }
            // Deleted so that the first connect makes TableSet.accdb afresh.
            File.Delete(ProgramDir + "TableSet.accdb");
            // The socket path goes in the catalog box.
            Connect(d => d.rbMySQL, "conv", "pw1", "shop", sock);
            Assert.Equal("Source: MySQL - shop.conv", main.lblSource.Text);
            // The first open carved TableSet.accdb out of MSOfficeXML.dll; a view stored in it shows.
            Sql(ProgramDir + "TableSet.accdb", "CREATE TABLE MySqlSet (DBName Text(255), host Text(255), ViewName Text(255), Query Memo)",
                "INSERT INTO MySqlSet VALUES ('shop.conv', '" + sock + "', 'Pens', 'select name from pens')");
            // The second connect reads the stored view into the SQLViews node.
            Connect(d => d.rbMySQL, "conv", "pw1", "shop", sock);
            Assert.Equal(new[] { "Pens" }, Texts(Node("SQLViews")));
            main.tvwData.SelectedNode = Node("SQLViews", "Pens");
            Assert.Equal("Quill", main.DataGridView1.Rows[0].Cells["name"].Value);

            Connect(d => d.rbMySQL, "conv", "wrong", "shop", sock, f => f.DialogResult = DialogResult.OK);
            Assert.Contains(seen, s => s.Contains("Connection Error") && s.Contains("Access denied for user 'conv'"));
        }
        finally
        {
            // Killed in finally, so a failed assert leaves no server running.
            server.Kill();
            server.WaitForExit();
        }
    }

    [Fact]
    public void OdbcDsnTableLoadsThroughSystemXmlAndTempCsv()
    {
        string db = dir + "shop.db";
        File.WriteAllBytes(db, new byte[0]);
        Sql(db, "CREATE TABLE Products (ProductID int, Name varchar(30))", "INSERT INTO Products VALUES (1,'Chai'),(2,'Chang'),(3,'Syrup')");
        // Defines a DSN named Shop on the SQLite3 ODBC driver over the test's file.
        string ini = "[ODBC Data Sources]\nShop=SQLite3\n\n[Shop]\nDriver=SQLite3\nDatabase=" + db + "\n";
        File.WriteAllText(dir + "odbc.ini", ini);
        // Under Mono the dialog reads ODBC.INI from the working folder (SystemDirectory is empty).
        File.WriteAllText(dir + "ODBC.INI", ini);
        string cwd = Environment.CurrentDirectory;
        // The working folder is switched for the dialog and restored in finally.
        Environment.CurrentDirectory = dir;
        object[] dsns = null;
        try
        {
            replies.Enqueue(f =>
            {
                var d = (frmOpenDB)f;
                d.rbODBC.Checked = true;
                dsns = d.ListBox1.Items.Cast<object>().ToArray();
                d.ListBox1.SelectedIndex = 0;
                // The dialog is closed without OK, and the test then runs SystemXML.exe itself.
                d.Close();
            });
            main.ToolStripMenuItem30.PerformClick();
        }
        finally
        {
            Environment.CurrentDirectory = cwd;
        }
        Assert.Equal(new object[] { "Shop" }, dsns);
        // SystemXML.exe with the arguments btnOk_Click builds (it runs from the program's folder), which
        // also keeps the table name.
        GlobModl.db_ConnStr = "Products";
        // SystemXML.exe is found five folders above the test output, in out. Empty user, password
        // and SQL go as _$empty$_, so the whole Products table is written to dir/TEMP.csv; the
        // folder loses its trailing '/'.
        var run = new ProcessStartInfo("mono", Path.Combine(ProgramDir, "..", "..", "..", "..", "..", "out", "SystemXML.exe") + " Shop _$empty$_ _$empty$_ Products _$empty$_ " + dir.TrimEnd('/')) { UseShellExecute = false };
        // ODBCINI points unixODBC at the test's odbc.ini.
        run.EnvironmentVariables["ODBCINI"] = dir + "odbc.ini";
        Process.Start(run).WaitForExit();

        // OpenCsvFile is private; it loads TEMP.csv into the tree as the ODBC source.
        typeof(frmMain).GetMethod("OpenCsvFile", BF).Invoke(main, new object[] { dir + "TEMP.csv" });
        Assert.Equal("Shop", main.tvwData.Nodes[0].Text);
        Assert.Contains("DataBase Type=ODBC", Texts(Node("DBProperties")));
        main.tvwData.SelectedNode = Node("Products");
        // Cells[1] is the Name column.
        Assert.Equal(new object[] { "Chai", "Chang", "Syrup" }, main.DataGridView1.Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow).Select(r => r.Cells[1].Value).ToArray());
    }
}
