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
/// The date filter box, options, tag setup, micros, the XMLFox call and the Excel conversion mode,
/// each done on the running program as a user does it: the program starts as it does for a user,
/// the action is taken on its main window, and every dialog it opens is answered by the test's
/// answer function (a dialog it does not answer is closed).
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

    private static DataTable Prices()
    {
        var t = new DataTable("Prices");
        t.Columns.Add("Name");
        t.Columns.Add("Price", typeof(double));
        t.Columns.Add("Day", typeof(DateTime));
        for (int i = 0; i < 30; i++)
            t.Rows.Add("n" + i % 5, i * 1.5, new DateTime(2020, 1, 1).AddDays(i));
        return t;
    }

    /// <summary>Shows a table in the grid as picking it in the tree does (tvwData_AfterSelect).</summary>
    private static void ShowTable(frmMain main)
    {
        var ds = new DataSet();
        ds.Tables.Add(Prices());
        main.GetType().GetField("dsSource", Any).SetValue(main, ds);
        GlobModl.tableName = "Prices";
        main.BindingSource1.DataSource = ds.Tables["Prices"];
        main.DataGridView1.DataSource = main.BindingSource1;
        main.btnFilter.Enabled = true;
    }

    [Fact]
    public void DateFilterBoxRefusesALetterWithItsWarning()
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
                gridX.CurrentCell = gridX.Rows[0].Cells["Day"];
                Click(filter, "Condition...");
                filter.Close();
                return true;
            }
            if (!(f is frmFilterDate)) return false;
            // A letter typed into the date range's first box.
            var box = (TextBox)Get(f, "TextBox1");
            box.Focus();
            var key = new KeyPressEventArgs('x');
            box.GetType().GetMethod("OnKeyPress", Any).Invoke(box, new object[] { key });
            warnings.Add((key.Handled ? "refused: " : "taken: ") + ((ToolTip)Get(box, "toolTip1")).GetToolTip(box));
            f.Close();
            return true;
        });
        Assert.Equal(new[] { "refused: Please enter numbers and '/' only" }, warnings);
    }

    [Fact]
    public void OptionsAreKeptAfterRestart()
    {
        RunProgram(main =>
        {
            main.ToolStripMenuItem18.PerformClick();
            WaitClosed<frmOptions>();
        }, f =>
        {
            if (!(f is frmOptions)) return false;
            var editors = (Dictionary<string, Control>)Get(f, "editors");
            ((ComboBox)editors["WritMeth"]).SelectedItem = "wd - with DTD";
            editors["DelimitedChr"].Text = "|";
            Click(f, "OK");
            return true;
        });
        GlobModl.WritMeth = 1;
        GlobModl.DelimitedChr = ";";
        RunProgram(main => { }, f => false);
        Assert.Equal(4, GlobModl.WritMeth);
        Assert.Equal("|", GlobModl.DelimitedChr);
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

    // A template without "=" takes the value into the element's name, so its closing tag must too.
    [Fact]
    public void TagSetupClosesANameTemplateWithItsValue()
    {
        string[] saved = { GlobModl.tag1Record, GlobModl.tag2Record, GlobModl.tagEndRecord };
        try
        {
            using (var f = new frmTagSetup())
            {
                var boxes = (TextBox[])Get(f, "boxes");
                boxes[4].Text = "row";
                boxes[5].Text = "SourceTableName";
                f.Show();
                Click(f, "OK");
            }
            Assert.Equal("row|SourceTableName|", GlobModl.tagEndRecord);
        }
        finally
        {
            GlobModl.tag1Record = saved[0]; GlobModl.tag2Record = saved[1]; GlobModl.tagEndRecord = saved[2];
        }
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
        // The console's reading (Module1.ExportXml.vb): the first key starting with "1", "*" read as a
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
