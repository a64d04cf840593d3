/*
 * Runs the whole program through RunProgram and checks what survives a restart, what a menu shows,
 * and which forms a click opens. Each test passes RunProgram an action on the main window and a
 * predicate over the forms that appear, then asserts on values captured inside or on settings
 * stored afterwards.
 */
using Microsoft.VisualBasic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using XMLConverter;
using Xunit;

/// <summary>Window place, panes, secure code and the demo check of Save Output, on the running program.</summary>
public partial class DesktopToolsTests
{
    [Fact]
    public void WindowPlaceAndToggledPaneWidthComeBackAfterRestart()
    {
        int width = 0;
        bool toggled = false;
        RunProgram(main =>
        {
            // The second run must restore these exact bounds and the pane's width from before the
            // toggle, not the collapsed 0.
            main.SetBounds(120, 90, 700, 420);
            width = main.pnlLeft.Width;
            main.btnLeft.PerformClick();
            toggled = main.pnlLeft.Width == 0 && main.btnSourceTarget.Visible && main.btnSourceTarget.Text == "Source";
        }, f => false);
        var place = new Rectangle();
        int restored = 0;
        RunProgram(main => { place = main.Bounds; restored = main.pnlLeft.Width; }, f => false);
        Assert.True(toggled);
        Assert.Equal(new Rectangle(120, 90, 700, 420), place);
        Assert.Equal(width, restored);
    }

    [Fact]
    public void SecureCodeShownIsTheOneThisMachinePasses()
    {
        string code = null;
        bool passes = false;
        RunProgram(main =>
        {
            main.ToolStripMenuItem15.PerformClick();
            var form = Application.OpenForms.OfType<ConsoleApp.frmSecureCode>().Single();
            code = Controls(form).OfType<TextBox>().Single().Text;
            form.Close();
            string helpDoc = GlobModl.HelpDoc;
            GlobModl.HelpDoc = code;
            // Feeds the displayed code in through HelpDoc and asks the private installation check;
            // HelpDoc is restored afterwards.
            passes = (bool)typeof(frmMain).GetMethod("IsAuthorizedInstallation", Any).Invoke(main, null);
            GlobModl.HelpDoc = helpDoc;
        }, f => f is ConsoleApp.frmSecureCode);
        Assert.False(string.IsNullOrEmpty(code));
        Assert.True(passes, code);
    }

    [Fact]
    public void SaveButtonInDemoModeShowsRegistrationAndExitRemovesTheTempFile()
    {
        bool register = false, saveDialog = false;
        RunProgram(main =>
        {
            GlobModl.tableName = "t";
            // Without a target extension and a filled view, the save button would have nothing to
            // save.
            typeof(frmMain).GetField("targetExt", Any).SetValue(main, "xml");
            ((XMLView)Get(main, "XMLVw")).PopulateTabs("<t/>", 1, "xml");
            GlobModl.bConsoleAppExprd = true;
            main.tlBtnSave.PerformClick();
        }, f =>
        {
            register |= f is frmRegister;
            // The save dialog is recognized by its caption; in demo mode it must never open.
            saveDialog |= f.Text == "Save Data Target";
            return false;
        });
        Assert.True(register);
        Assert.False(saveDialog);
        Assert.False(File.Exists(GlobModl.TempDir + "Temp.xml"), "the view's temp file outlived the exit");
    }

    [Fact]
    public void DatabasePasswordIsStoredOnlyWhenConnectionInfoIsSaved()
    {
        RunProgram(main => { GlobModl.db_Password = "tiger"; GlobModl.dbSaveInfo = true; }, f => false);
        Assert.Equal("tiger", Interaction.GetSetting("XMLConverter", "ConnectDB", "db_Password"));
        RunProgram(main => { GlobModl.db_Password = "tiger"; GlobModl.dbSaveInfo = false; }, f => false);
        // With dbSaveInfo off, the stored password is blanked rather than left at the value from
        // the first run.
        Assert.Equal("", Interaction.GetSetting("XMLConverter", "ConnectDB", "db_Password"));
    }
}
