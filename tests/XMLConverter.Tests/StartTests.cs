using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using XMLConverter;
using XMLConverter.My;
using Xunit;

public class StartTests
{
    // The program looks for MSOfficeXML.dll beside itself; here it sits beside the test assembly.
    private static readonly string ProgramDir = Path.GetDirectoryName(typeof(frmMain).Assembly.Location) + Path.DirectorySeparatorChar;

    [Fact]
    public void StartShowsWelcomeThenDemoTitledMainWindowAndSavesSettings()
    {
        foreach (var setting in new[] { new[] { "Options", "ShowWelcome" }, new[] { "Positions", "frmWidth" } })
            try { Interaction.DeleteSetting("XMLConverter", setting[0], setting[1]); } catch (ArgumentException) { }
        GlobModl.AppPath = ProgramDir;
        string title = null;
        int width = 0;
        bool sawWelcome = false;
        var thread = new Thread(() =>
        {
            var timer = new System.Windows.Forms.Timer { Interval = 300 };
            timer.Tick += (s, e) =>
            {
                // Only this program's shown forms: earlier tests may leave forms of their own threads.
                var forms = Application.OpenForms.Cast<Form>().Where(f => f.Visible && !f.InvokeRequired).ToList();
                var main = forms.OfType<frmMain>().FirstOrDefault();
                var others = forms.Where(f => f != main).ToList();
                sawWelcome |= others.OfType<frmFront>().Any();
                others.ForEach(f => f.Close());
                if (others.Count > 0 || main == null || !main.Visible || title != null) return;
                title = main.Text;
                width = main.Width;
                // Closed from the message loop, as a click would, so that this handler has returned
                // and can close the announcement the closing may show.
                main.BeginInvoke(new Action(main.Close));
            };
            timer.Start();
            MyApplication.Main(new string[0]);
        });
        thread.SetApartmentState(ApartmentState.STA);
        thread.Start();
        Assert.True(thread.Join(TimeSpan.FromMinutes(2)), "the program did not end after its main window was closed");

        Assert.True(sawWelcome);
        Assert.Equal("XML Converter - Demo version", title);
        Assert.Equal("1", Interaction.GetSetting("XMLConverter", "Options", "ShowWelcome"));
        Assert.Equal(width.ToString(), Interaction.GetSetting("XMLConverter", "Positions", "frmWidth"));
    }

    [Fact]
    public void CarvedTempDatabaseOpensThroughOleDb()
    {
        GlobModl.AppPath = ProgramDir;
        var app = new MyApplication();
        typeof(MyApplication).GetMethod("CheckAccessEngine", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(app, null);

        string file = GlobModl.TempDir + "TEMP_XLS.accdb";
        Assert.True(new FileInfo(file).Length > 0);
        // The program's own System.Data.OleDb replacement, reached by reflection because the test
        // also sees the framework's type of that name.
        var connectionType = typeof(frmMain).Assembly.GetType("System.Data.OleDb.OleDbConnection");
        var connection = Activator.CreateInstance(connectionType, "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + file);
        connectionType.GetMethod("Open").Invoke(connection, null);
        connectionType.GetMethod("Close").Invoke(connection, null);
    }
}
