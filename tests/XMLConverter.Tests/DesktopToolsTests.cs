using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using XMLConverter;
using XMLConverter.My;
using Xunit;

// Every test drives the one program state (GlobModl, the settings): none may run beside another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// Grid tools, filters, options, tag setup, micros and the XMLFox call, each done on the running
/// program as a user does it: the program starts as it does for a user, the action is taken on its
/// main window, and every dialog it opens is answered by the test's answer function (a dialog it
/// does not answer is closed).
/// </summary>
public partial class DesktopToolsTests
{
    private static readonly string ProgramDir = Path.GetDirectoryName(typeof(frmMain).Assembly.Location) + Path.DirectorySeparatorChar;
    private const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic;

    private static object Get(object o, string name)
    {
        for (Type t = o.GetType(); t != null; t = t.BaseType)
            if (t.GetField(name, Any) != null)
                return t.GetField(name, Any).GetValue(o);
        return o.GetType().GetProperty(name, Any).GetValue(o);
    }

    private static void Call(object o, string name) =>
        o.GetType().GetMethod(name, Any).Invoke(o, new object[] { null, EventArgs.Empty });

    private static void Click(Form f, string text) =>
        Controls(f).OfType<Button>().First(b => b.Text == text || b.Name == text).PerformClick();

    private static IEnumerable<Control> Controls(Control c) =>
        c.Controls.Cast<Control>().SelectMany(x => new[] { x }.Concat(Controls(x)));

    /// <summary>
    /// Starts the program, runs act on its main window once it shows, then closes it (which saves
    /// the settings). answer gets every other window as it appears and returns false for those it
    /// leaves to be closed.
    /// </summary>
    private static void RunProgram(Action<frmMain> act, Func<Form, bool> answer)
    {
        GlobModl.AppPath = ProgramDir;
        Exception error = null;
        var thread = new Thread(() =>
        {
            var seen = new HashSet<Form>();
            bool started = false;
            var timer = new System.Windows.Forms.Timer { Interval = 200 };
            // The action and the answers run from the message loop, not inside the timer's tick
            // (Mono does not fire a timer again while its tick runs), so that the dialogs they open
            // are answered too.
            timer.Tick += (s, e) =>
            {
                var forms = Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList();
                var main = forms.OfType<frmMain>().FirstOrDefault();
                foreach (Form f in forms.Where(f => f != main && seen.Add(f)))
                    f.BeginInvoke((Action)(() =>
                    {
                        try { if (!answer(f)) f.Close(); }
                        catch (Exception ex) { error = error ?? ex; f.Close(); }
                    }));
                if (started || main == null || forms.Count > 1) return;
                started = true;
                main.BeginInvoke((Action)(() =>
                {
                    try { act(main); }
                    catch (Exception ex) { error = error ?? ex; }
                    main.Close();
                }));
            };
            timer.Start();
            MyApplication.Main(new string[0]);
        });
        thread.SetApartmentState(ApartmentState.STA);
        thread.Start();
        Assert.True(thread.Join(TimeSpan.FromMinutes(2)), "the program did not end");
        if (error != null) throw new Exception("in the program: " + error.Message, error);
    }

    /// <summary>Lets the program run until no window of type T is open (a modeless dialog).</summary>
    private static void WaitClosed<T>()
    {
        for (int i = 0; i < 200 && Application.OpenForms.OfType<T>().Any(); i++)
        {
            Application.DoEvents();
            Thread.Sleep(25);
        }
    }

    private static List<DataGridViewRow> Rows(frmMain main) =>
        main.DataGridView1.Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow).ToList();

    private static DataTable Prices()
    {
        var t = new DataTable("Prices");
        t.Columns.Add("Name");
        t.Columns.Add("Price", typeof(double));
        t.Columns.Add("Day", typeof(DateTime));
        t.Columns.Add("Code");
        for (int i = 0; i < 30; i++)
            t.Rows.Add("n" + i % 5, i * 1.5, new DateTime(2020, 1, 1).AddDays(i), "c" + i);
        return t;
    }

    /// <summary>
    /// Shows a table in the grid as picking it in the tree does (tvwData_AfterSelect). Under Mono
    /// this binding throws while the grid sizes its columns by their cells (AutoSizeColumnsMode
    /// AllCells*/DisplayedCells*, the default setting being AllCellsExceptHeader); setting the
    /// mode after binding works.
    /// </summary>
    private static void ShowTable(frmMain main)
    {
        var ds = new DataSet();
        ds.Tables.Add(Prices());
        main.GetType().GetField("akp", Any).SetValue(main, ds);
        GlobModl.tableName = "Prices";
        main.BindingSource1.DataSource = ds.Tables["Prices"];
        main.DataGridView1.DataSource = main.BindingSource1;
        main.btnFilter.Enabled = true;
    }

    [Fact]
    public void UniqueRowsOnlyShowsOneRowPerValueAndBack()
    {
        int unique = 0, back = 0;
        string header = null;
        RunProgram(main =>
        {
            ShowTable(main);
            GlobModl.bConsoleAppExprd = false;
            main.GetType().GetMethod("DataGridView1_CellMouseEnter", Any).Invoke(main, new object[] { null, new DataGridViewCellEventArgs(0, -1) });
            main.menuColumn5.PerformClick();
            unique = Rows(main).Count;
            header = main.DataGridView1.Columns[0].HeaderText;
            main.menuColumn5.PerformClick();
            back = Rows(main).Count;
        }, f => false);
        Assert.Equal(5, unique);
        Assert.Equal("Name\n[Unique]", header);
        Assert.Equal(30, back);
    }

    [Fact]
    public void FilterByDateAndNumberRangeLeavesMatchingRows()
    {
        var days = new List<DateTime>();
        RunProgram(main =>
        {
            ShowTable(main);
            main.btnFilter.PerformClick();
            days = Rows(main).Select(r => (DateTime)r.Cells["Day"].Value).ToList();
        }, f =>
        {
            if (f is frmFilter filter)
            {
                var gridX = (DataGridView)Get(filter, "gridX");
                gridX.CurrentCell = gridX.Rows[0].Cells["Day"];
                Click(filter, "Condition...");
                gridX.CurrentCell = gridX.Rows[0].Cells["Price"];
                Click(filter, "Condition...");
                Click(filter, "Filter");
                return true;
            }
            // The range dialogs: from day 10 to before day 20, price above 5 up to 30.
            bool date = f is frmFilterDate;
            if (!date && !(f is frmFilterNumeric)) return false;
            ((ComboBox)Get(f, "ComboBox1")).Text = date ? ">=" : ">";
            ((TextBox)Get(f, "TextBox1")).Text = date ? "01/10/2020" : "5";
            ((ComboBox)Get(f, "ComboBox2")).Text = date ? "<" : "<=";
            ((TextBox)Get(f, "TextBox2")).Text = date ? "01/20/2020" : "30";
            Click(f, "btnFilter");
            return true;
        });
        Assert.Equal(Enumerable.Range(9, 10).Select(i => new DateTime(2020, 1, 1).AddDays(i)), days);
    }

    [Fact]
    public void FilterByValueLeavesMatchingRows()
    {
        var rows = new List<string>();
        RunProgram(main =>
        {
            ShowTable(main);
            main.btnFilter.PerformClick();
            rows = Rows(main).Select(r => r.Cells["Name"].Value + " " + r.Cells["Code"].Value).ToList();
        }, f =>
        {
            if (!(f is frmFilter filter)) return false;
            // Name equal to n1, and a code ending with 1.
            filter.tbl.Rows[0]["Name"] = "n1";
            ((ComboBox)Get(filter, "cboOp")).SelectedItem = "ends with";
            ((TextBox)Get(filter, "txtText")).Text = "1";
            var gridX = (DataGridView)Get(filter, "gridX");
            gridX.CurrentCell = gridX.Rows[0].Cells["Code"];
            Click(filter, "Condition...");
            Click(filter, "Filter");
            return true;
        });
        Assert.Equal(new[] { "n1 c1", "n1 c11", "n1 c21" }, rows);
    }

    [Fact]
    public void FilterBoxesWarnOfWhatTheyCannotTake()
    {
        var warnings = new List<string>();
        RunProgram(main =>
        {
            ShowTable(main);
            main.btnFilter.PerformClick();
        }, f =>
        {
            if (f is frmFilter filter)
            {
                var gridX = (DataGridView)Get(filter, "gridX");
                foreach (string column in new[] { "Day", "Price" })
                {
                    gridX.CurrentCell = gridX.Rows[0].Cells[column];
                    Click(filter, "Condition...");
                }
                filter.Close();
                return true;
            }
            if (!(f is frmFilterDate) && !(f is frmFilterNumeric)) return false;
            // A letter typed into the range's first box.
            var box = (TextBox)Get(f, "TextBox1");
            box.Focus();
            var key = new KeyPressEventArgs('x');
            box.GetType().GetMethod("OnKeyPress", Any).Invoke(box, new object[] { key });
            warnings.Add((key.Handled ? "refused: " : "taken: ") + ((ToolTip)Get(box, "toolTip1")).GetToolTip(box));
            f.Close();
            return true;
        });
        Assert.Equal(new[] { "refused: Please enter numbers and '/' only", "refused: Please enter numbers and '.' only" }, warnings);
    }

    [Fact]
    public void OptionsAndGridPreferencesAreAppliedAndKeptAfterRestart()
    {
        var mode = DataGridViewSelectionMode.FullRowSelect;
        RunProgram(main =>
        {
            main.ToolStripMenuItem18.PerformClick();
            WaitClosed<frmOptions>();
            mode = main.DataGridView1.SelectionMode;
        }, f =>
        {
            if (!(f is frmOptions)) return false;
            var editors = (Dictionary<string, Control>)Get(f, "editors");
            ((ComboBox)editors["WritMeth"]).SelectedIndex = 1;
            editors["DelimitedChr"].Text = "|";
            ((ComboBox)editors["DGVSelectionMode"]).SelectedItem = "CellSelect";
            Click(f, "OK");
            return true;
        });
        Assert.Equal(DataGridViewSelectionMode.CellSelect, mode);
        GlobModl.WritMeth = 1;
        GlobModl.DelimitedChr = ";";
        RunProgram(main => mode = main.DataGridView1.SelectionMode, f => false);
        Assert.Equal(2, GlobModl.WritMeth);
        Assert.Equal("|", GlobModl.DelimitedChr);
        Assert.Equal(DataGridViewSelectionMode.CellSelect, mode);
    }

    [Fact]
    public void TagSchemaChosenInTagSetupIsKeptAfterRestart()
    {
        RunProgram(main => { main.ToolStripMenuItem16.PerformClick(); WaitClosed<frmTagSetup>(); }, f =>
        {
            if (!(f is frmTagSetup)) return false;
            ((ComboBox)Get(f, "cboSchema")).SelectedItem = "TransX tags Schema";
            Click(f, "OK");
            return true;
        });
        GlobModl.tag1Record = "";
        GlobModl.tagEndField = "";
        RunProgram(main => { }, f => false);
        Assert.Equal("row", GlobModl.tag1Record);
        Assert.Equal("row", GlobModl.tagEndRecord);
        Assert.Equal("col name=", GlobModl.tag1Field);
        Assert.Equal("col", GlobModl.tagEndField);
    }

    [Fact]
    public void MicroIsStoredAsTheConsoleRunsIt()
    {
        try { Interaction.DeleteSetting("XMLConverter", "Micros"); } catch (ArgumentException) { }
        RunProgram(main =>
        {
            ((ToolStripMenuItem)Get(main, "ToolStripMenuItem20")).PerformClick();
            WaitClosed<frmMicros>();
        }, f =>
        {
            if (!(f is frmMicros)) return false;
            var grid = (DataGridView)Get(f, "grid");
            grid.Rows.Add(false, "old", "echo old");
            grid.Rows.Add(true, "Copy it", "cp -f /tmp/x");
            Click(f, "OK");
            return true;
        });
        // The console's reading (Module1.3.vb): the first key starting with "1", "*" read as a
        // space, the command after " | ".
        string[,] micros = Interaction.GetAllSettings("XMLConverter", "Micros");
        string command = null;
        for (int j = 0; j <= micros.GetUpperBound(0) && command == null; j++)
            if (micros[j, 0].StartsWith("1"))
                command = Strings.Mid(Strings.Replace(micros[j, 1], "*", " "), Strings.InStr(Strings.Replace(micros[j, 1], "*", " "), " | ") + 3);
        Assert.Equal("cp -f /tmp/x", command);
    }

    [Fact]
    public void ConvertXmlToHandsTheFileToXMLFoxAdvance()
    {
        // Where LoadSettings finds the editor: the stand-in built beside the program in out/.
        string fox = Path.GetFullPath(ProgramDir + "../../../../../out/XMLFox/XMLFoxAdvance.exe");
        string log = Path.GetDirectoryName(fox) + "/received.log";
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\DrareRen\XMLFoxAdvance").SetValue("rootDir", fox);
        string xml = Path.Combine(Path.GetTempPath(), "convert me " + Guid.NewGuid().ToString("N") + ".xml");
        File.WriteAllText(xml, "<a/>");
        frmMain program = null;
        RunProgram(main => { program = main; main.tsmnConvertXML.PerformClick(); }, f =>
        {
            if (program == null || !f.GetType().FullName.Contains("CommonDialog")) return false;
            ((ComboBox)Get(program.dlgOpen, "fileNameComboBox")).Text = xml;
            ((Button)Get(program.dlgOpen, "openSaveButton")).PerformClick();
            return true;
        });
        for (int i = 0; i < 100 && !(File.Exists(log) && File.ReadAllText(log).Contains(xml)); i++)
            Thread.Sleep(100);
        // The stand-in shows the file name and waits: it is ended here, by its process id.
        foreach (string dir in Directory.GetDirectories("/proc"))
            if (int.TryParse(Path.GetFileName(dir), out int id) && File.Exists(dir + "/cmdline") && File.ReadAllText(dir + "/cmdline").Contains(xml))
                System.Diagnostics.Process.GetProcessById(id).Kill();
        Assert.Contains("\t" + xml, File.ReadAllText(log));
    }

    [Fact]
    public void ExcelConversionModeDecidesHowTheWorkbookIsRead()
    {
        string book = Path.GetFullPath(ProgramDir + "../../../../ConsoleApp.Tests/data/book.xlsx");
        GlobModl.allowHdr = true;
        frmMain program = null;
        bool asked = false;
        RunProgram(main =>
        {
            program = main;
            GlobModl.XlsConvertMode = true;
            main.ToolStripMenuItem7.PerformClick();
        }, f =>
        {
            if (program != null && f.GetType().FullName.Contains("CommonDialog"))
            {
                ((ComboBox)Get(program.dlgOpen, "fileNameComboBox")).Text = book;
                ((Button)Get(program.dlgOpen, "openSaveButton")).PerformClick();
                return true;
            }
            if (!(f is frmXlsConvertMode)) return false;
            asked = true;
            // The first rows are data, and the question is not to come again.
            foreach (CheckBox box in Controls(f).OfType<CheckBox>())
                box.Checked = false;
            Click(f, "OK");
            return true;
        });
        // The program saved the answers; the next tests start from the defaults again.
        Interaction.SaveSetting("XMLConverter", "Options", "allowHdr", "1");
        Interaction.SaveSetting("XMLConverter", "Positions", "XlsConvertMode", "1");
        Assert.True(asked);
        Assert.False(GlobModl.allowHdr);
        Assert.False(GlobModl.XlsConvertMode);
        Assert.Contains("hdr=no", GlobModl.strConn);
    }
}
