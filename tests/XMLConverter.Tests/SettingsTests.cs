using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.Win32;
using XMLConverter;
using XMLConverter.My;
using Xunit;

// Each test starts the whole program; two at once would share one message loop's forms and settings.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class SettingsTests
{
    private static readonly string ProgramDir = Path.GetDirectoryName(typeof(frmMain).Assembly.Location) + Path.DirectorySeparatorChar;
    private const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;

    /// <summary>
    /// Starts the program as a user does, closes the welcome and announcement windows, runs act on
    /// the main window, then closes it (its closing handler saves the settings). Modal windows that
    /// act opens meet dialog while act waits for them.
    /// </summary>
    private static void RunMain(Action<frmMain> act, Action<Form> dialog = null)
    {
        GlobModl.AppPath = ProgramDir;
        Exception error = null;
        bool acted = false;
        var thread = new Thread(() =>
        {
            var timer = new System.Windows.Forms.Timer { Interval = 300 };
            timer.Tick += (s, e) =>
            {
                var forms = Application.OpenForms.Cast<Form>().ToList();
                var main = forms.OfType<frmMain>().FirstOrDefault();
                foreach (var f in forms.Where(f => f != main))
                {
                    if (f is frmFront || f is frmAd || f.GetType().Name == "MessageBoxForm") f.Close();
                    else dialog?.Invoke(f);
                }
                if (acted || main == null || !main.Visible || forms.Any(f => f is frmFront)) return;
                acted = true;
                // Outside the tick, so that the timer keeps meeting the modal windows act opens.
                main.BeginInvoke(new Action(() =>
                {
                    try { act(main); } catch (Exception ex) { error = ex; }
                    main.Close();
                }));
            };
            timer.Start();
            MyApplication.Main(new string[0]);
        });
        thread.SetApartmentState(ApartmentState.STA);
        thread.Start();
        Assert.True(thread.Join(TimeSpan.FromMinutes(2)), "the program did not end");
        Assert.True(acted, "the main window never showed");
        if (error != null) throw new Exception("in the program", error);
    }

    private static object Field(object o, string name) => o.GetType().GetField(name, Any).GetValue(o);
    private static IEnumerable<Control> All(Control c) => c.Controls.Cast<Control>().SelectMany(x => All(x).Prepend(x));
    private static Button OkButton(Form f) => All(f).OfType<Button>().First(b => b.Text == "OK");

    /// <summary>Types the path into a file dialog's name box and presses its Open/Save button.</summary>
    private static void Accept(FileDialog dlg, string path)
    {
        ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", Any).GetValue(dlg)).Text = path;
        ((Button)typeof(FileDialog).GetField("openSaveButton", Any).GetValue(dlg)).PerformClick();
    }

    [Fact]
    public void OptionTagMicroAndWindowPlaceSurviveARestart()
    {
        try { Interaction.DeleteSetting("XMLConverter"); } catch (ArgumentException) { }
        RunMain(main =>
        {
            main.ToolStripMenuItem18.PerformClick();
            var options = Application.OpenForms.OfType<frmOptions>().Single();
            var editors = (Dictionary<string, Control>)Field(options, "editors");
            ((ComboBox)editors["WritMeth"]).SelectedIndex = 1;
            editors["DelimitedChr"].Text = ",";
            OkButton(options).PerformClick();
            main.ToolStripMenuItem16.PerformClick();
            var tags = Application.OpenForms.OfType<frmTagSetup>().Single();
            ((TextBox[])Field(tags, "boxes"))[4].Text = "rec";
            OkButton(tags).PerformClick();
            main.ToolStripMenuItem20.PerformClick();
            var micros = Application.OpenForms.OfType<frmMicros>().Single();
            ((DataGridView)Field(micros, "grid")).Rows.Add(true, "copy", "cp");
            OkButton(micros).PerformClick();
            main.SetBounds(120, 90, 700, 420);
        });
        Assert.Equal("copy*|*cp", Interaction.GetSetting("XMLConverter", "Micros", "11"));

        GlobModl.WritMeth = 1;
        GlobModl.DelimitedChr = ";";
        GlobModl.tag1Record = "";
        var place = new System.Drawing.Rectangle();
        RunMain(main => place = main.Bounds);
        Assert.Equal(2, GlobModl.WritMeth);
        Assert.Equal(",", GlobModl.DelimitedChr);
        Assert.Equal("rec", GlobModl.tag1Record);
        Assert.Equal(new System.Drawing.Rectangle(120, 90, 700, 420), place);
    }

    [Fact]
    public void ToggledSourcePaneKeepsItsWidthForTheNextStart()
    {
        int width = 0;
        bool shown = false;
        RunMain(main =>
        {
            width = main.pnlLeft.Width;
            main.btnLeft.PerformClick();
            shown = main.pnlLeft.Width == 0 && main.btnSourceTarget.Visible && main.btnSourceTarget.Text == "Source";
        });
        Assert.True(shown);
        Assert.Equal(width.ToString(), Interaction.GetSetting("XMLConverter", "Positions", "pnlLWidth"));
    }

    [Fact]
    public void SecureCodeShownIsTheOneThisMachinePasses()
    {
        string code = null;
        bool passes = false;
        RunMain(main =>
        {
            main.ToolStripMenuItem15.PerformClick();
            var form = Application.OpenForms.OfType<ConsoleApp.frmSecureCode>().Single();
            code = All(form).OfType<TextBox>().Single().Text;
            form.Close();
            string helpDoc = GlobModl.HelpDoc;
            GlobModl.HelpDoc = code;
            passes = (bool)typeof(frmMain).GetMethod("IsAuthorizedInstallation", Any).Invoke(main, null);
            GlobModl.HelpDoc = helpDoc;
        });
        Assert.False(string.IsNullOrEmpty(code));
        Assert.True(passes, code);
    }

    [Fact]
    public void ConvertXmlButtonHandsTheChosenFileToXmlFox()
    {
        string xml = Path.Combine(Path.GetTempPath(), "convert " + Guid.NewGuid().ToString("N") + ".xml");
        File.WriteAllText(xml, "<a/>");
        RunMain(main => main.tlBtnXML2.PerformClick(),
            f => { if (f.Text == "Open XML to convert") Accept(Application.OpenForms.OfType<frmMain>().Single().dlgOpen, xml); });

        string fox = (string)Registry.LocalMachine.OpenSubKey(@"SOFTWARE\DrareRen\XMLFoxAdvance").GetValue("rootDir");
        string log = Path.Combine(Path.GetDirectoryName(fox.Replace('\\', '/')), "received.log");
        string received = "";
        for (int i = 0; i < 100 && !received.Contains(xml); i++, Thread.Sleep(200))
            received = File.Exists(log) ? File.ReadAllText(log) : "";
        // The stand-in stays open showing what it received; end it by its id.
        foreach (var p in Process.GetProcesses())
            try { if (File.ReadAllText("/proc/" + p.Id + "/cmdline").Contains(xml)) p.Kill(); } catch (IOException) { }
        Assert.Contains("\t" + xml, received);
    }

    [Fact]
    public void SaveOutputWritesTheViewOnlyPastTheDemoCheck()
    {
        string target = Path.Combine(Path.GetTempPath(), "out" + Guid.NewGuid().ToString("N") + ".xml");
        string text = "<?xml version=\"1.0\"?>\n<t29><row>1</row></t29>";
        bool registerShown = false, writtenInDemo = true;
        RunMain(main =>
        {
            GlobModl.tableName = "t29";
            typeof(frmMain).GetField("akh", Any).SetValue(main, "xml");
            ((XMLView)typeof(frmMain).GetProperty("XMLVw", Any).GetValue(main)).PopulateTabs(text, 1, "xml");
            GlobModl.bConsoleAppExprd = true;
            main.tlBtnSave.PerformClick();
            writtenInDemo = File.Exists(target);
            GlobModl.bConsoleAppExprd = false;
            main.ToolStripMenuItem8.PerformClick();
        }, f =>
        {
            registerShown |= f is frmRegister;
            if (f is frmRegister) f.Close();
            if (f.Text == "Save Data Target") Accept(Application.OpenForms.OfType<frmMain>().Single().dlgSave, target);
        });
        Assert.True(registerShown);
        Assert.False(writtenInDemo);
        Assert.Equal(text, File.ReadAllText(target));
    }
}
