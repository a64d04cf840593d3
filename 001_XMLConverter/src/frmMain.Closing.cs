/*
 * Handles the main form's closing by saving the user's options, window layout, XSL styling,
 * database connection details, XML tag texts and grid settings through VB's SaveSetting, which on
 * Windows writes them to the current user's registry under VB and VBA Program Settings. Before
 * that it closes help windows through a new HelpSystem and records the window state. When
 * GlobModl.bClose is set, it returns right after recording that state, so nothing is saved or
 * deleted. Otherwise it then deletes leftover temporary and .xsl files. When GlobModl.bConsoleApp
 * is set, it uses the current second to choose between an announcement dialog and a web page, and
 * it requests a series of remote addresses.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Net;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using XMLConverter;

namespace XMLConverter
{
    public partial class frmMain : System.Windows.Forms.Form
    {
        /// <summary>
        /// The method never sets e.Cancel, so the form closes whatever happens here. Its outermost
        /// catch takes every exception, so no failure escapes to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void frmMain_Closing(object sender, CancelEventArgs e)
        {
            int savestate;
            // Holds the latest name returned by Dir in the cleanup loops; an empty string ends
            // each loop.
            string file;
            HelpSystem closer;
            try
            {
                lblStatus.Text = "XML Converter closing...";
                // Refresh repaints the status strip at once. The rest of the handler runs on the
                // UI thread without returning to the message loop, so the closing text would
                // otherwise appear only at the end.
                StatusStrip1.Refresh();

                // Close Help Windows 
                try
                {
                    // A new HelpSystem is created only to call Close on it. Any exception from
                    // this is discarded, so a help failure never stops the saving below.
                    closer = new HelpSystem();
                    closer.Close();
                }
                catch (Exception ex1)
                {
                    // SetProjectError followed at once by ClearProjectError records the exception
                    // in VB's Err object and then resets it, so the error is dropped with no
                    // trace. Every catch in this method uses the same pair.
                    ProjectData.SetProjectError(ex1);
                    ProjectData.ClearProjectError();
                }

                // The original state is kept as an int because the next steps force the window to
                // Normal. It is saved later under WindState, so the next start can restore a
                // maximized or minimized window.
                savestate = (int)WindowState;

                // With bClose set, the method leaves before any setting is saved and before any
                // temp file is deleted. The status text and the help windows have already been
                // handled above.
                if (GlobModl.bClose)
                    return;

                // Switching to Normal makes Height, Width, Top and Left report the restored bounds
                // instead of the maximized or minimized ones, so the sizes saved below are the
                // ones to restore. Boolean options are stored as the strings "1" and "0", so code
                // that reads them back must compare against those two strings.
                WindowState = FormWindowState.Normal;

                // вопросы сохранения параметров...
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    SettingKeys.MultipleTablesKey,
                    Conversions.ToString(GlobModl.MultipleTables ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    SettingKeys.AllowXslKey,
                    Conversions.ToString(GlobModl.allowXSL ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "SetTransX",
                    Conversions.ToString(GlobModl.SetTransX ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "Scenario",
                    Conversions.ToString(GlobModl.Scenario ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "XSD",
                    Conversions.ToString(GlobModl.XSD ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "EncodeLow",
                    Conversions.ToString(GlobModl.EncodeLow ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "Delimited",
                    Conversions.ToString(GlobModl.Delimited ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "DelimitedChr",
                    GlobModl.DelimitedChr);

                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "DateTimeCellFormat",
                    Conversions.ToString(GlobModl.DateTimeCellFormat));

                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "EmptyTags",
                    Conversions.ToString(GlobModl.EmptyTags ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "RidDBtags",
                    Conversions.ToString(GlobModl.RidDBtags ? "1" : "0"));
                // This key and a few others below are written under an app name or section taken
                // from SettingKeys instead of the literal "XMLConverter" and "Options". Reading
                // them back must use the same constants, or the stored values will not be found.
                Interaction.SaveSetting(
                    SettingKeys.AppName_WriteMethod, "Options",
                    "WritMeth",
                    Conversions.ToString(GlobModl.WritMeth));
                Interaction.SaveSetting(
                    SettingKeys.MappAppName, "Options",
                    "MappMeth",
                    Conversions.ToString(GlobModl.MappMeth));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "allowHdr",
                    Conversions.ToString(GlobModl.allowHdr ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    SettingKeys.OfficeWordKey,
                    Conversions.ToString(GlobModl.OfficeWord ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "FastXls",
                    Conversions.ToString(GlobModl.FastXls ? "1" : "0"));
                Interaction.SaveSetting(
                    SettingKeys.UTF_AppName, "Options",
                    "UTF8",
                    Conversions.ToString(GlobModl.UTF8 ? "1" : "0"));

                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "ShowWelcome",
                    Conversions.ToString(GlobModl.ShowWelcome ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "AnnonceDoNotShow",
                    Conversions.ToString(GlobModl.AnnonceDoNotShow ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "WordWdth",
                    Conversions.ToString(GlobModl.WordWdth));
                // The panel widths are recomputed from hiddenPaneWidth before they are saved. When
                // hiddenPane is 1, hiddenPaneWidth is the left panel width. When hiddenPane is 2,
                // it is the right one. In both cases the other panel gets the rest of the form
                // width. Example: Width 1000 and hiddenPaneWidth 300 with hiddenPane 1 give left
                // 300 and right 700. Any other hiddenPane leaves both widths as they are.
                if (hiddenPane == 1)
                {
                    pnlLeft.Width = hiddenPaneWidth;
                    // Inside checked, an overflow throws OverflowException. The outer catch
                    // swallows it, which ends the handler and skips every later save and cleanup
                    // step.
                    pnlRight.Width = checked(this.Width - hiddenPaneWidth);
                }
                else if (hiddenPane == 2)
                {
                    pnlRight.Width = hiddenPaneWidth;
                    pnlLeft.Width = checked(this.Width - hiddenPaneWidth);
                }
                // Height and Width here are the restored bounds, because the window was switched
                // to Normal above.
                Interaction.SaveSetting(
                    "XMLConverter", "Positions",
                    "frmHeight",
                    Conversions.ToString(this.Height));
                Interaction.SaveSetting(
                    "XMLConverter", "Positions",
                    "frmWidth",
                    Conversions.ToString(this.Width));
                Interaction.SaveSetting(
                    "XMLConverter", "Positions",
                    "pnlLHeight",
                    Conversions.ToString(pnlLeft.Height));
                // When a pane is hidden, the panel widths saved here are the ones just recomputed
                // from hiddenPaneWidth, not the widths that were on screen.
                Interaction.SaveSetting(
                    "XMLConverter", "Positions",
                    "pnlLWidth",
                    Conversions.ToString(pnlLeft.Width.ToString()));
                Interaction.SaveSetting(
                    "XMLConverter", "Positions",
                    "pnlRWidth",
                    Conversions.ToString(pnlRight.Width.ToString()));
                // savestate is the int value of the FormWindowState recorded before the switch to
                // Normal, not the current state.
                Interaction.SaveSetting(
                    "XMLConverter", "Positions",
                    "WindState",
                    Conversions.ToString(savestate));
                Interaction.SaveSetting(
                    "XMLConverter", "Positions",
                    "WindTop",
                    Conversions.ToString(Top));
                Interaction.SaveSetting(
                    "XMLConverter", "Positions",
                    "Windleft",
                    Conversions.ToString(Left));
                // XlsConvertMode is stored in the Positions section, not in Options, so it must be
                // read back from there.
                Interaction.SaveSetting(
                    "XMLConverter", "Positions",
                    "XlsConvertMode",
                    Conversions.ToString(GlobModl.XlsConvertMode ? "1" : "0"));

                // Data saved for XSLT fine tunning - all sessions will use saved values
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "EditFont",
                    GlobModl.EditFont);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "EditStyle",
                    GlobModl.EditStyle);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "EditSize",
                    Conversions.ToString(GlobModl.EditSize));
                // The find history and the find-and-replace history are each saved as the single
                // string that GlobModl holds.
                Interaction.SaveSetting(
                    "XMLConverter", "Find",
                    "FindList",
                    GlobModl.FindList);
                Interaction.SaveSetting(
                    "XMLConverter", "Find",
                    "FindReplaceList",
                    GlobModl.FindReplaceList);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "TitleFont",
                    GlobModl.TitleFont);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "TitleFClr",
                    GlobModl.TitleFClr);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "TitleBClr",
                    GlobModl.TitleBClr);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "TitleStyle",
                    GlobModl.TitleStyle);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "TitleSize",
                    GlobModl.TitleSize);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "OddFont",
                    GlobModl.OddFont);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "OddFClr",
                    GlobModl.OddFClr);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "OddBClr",
                    GlobModl.OddBClr);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "OddStyle",
                    GlobModl.OddStyle);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "OddSize",
                    GlobModl.OddSize);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "EvenFont",
                    GlobModl.EvenFont);
                // EvenFClr and EvenBClr go through Conversions.ToString, while the other colour
                // values in this section are passed as they are.
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "EvenFClr",
                    Conversions.ToString(GlobModl.EvenFClr));
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "EvenBClr",
                    Conversions.ToString(GlobModl.EvenBClr));
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "EvenStyle",
                    GlobModl.EvenStyle);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "EvenSize",
                    GlobModl.EvenSize);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "BgClr",
                    GlobModl.BgClr);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "BorderClr",
                    GlobModl.BorderClr);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "BorderClrLgt",
                    GlobModl.BorderClrLgt);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "BorderClrDrk",
                    GlobModl.BorderClrDrk);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "BorderW",
                    GlobModl.BorderW);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "CellP",
                    GlobModl.CellP);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "CellS",
                    GlobModl.CellS);
                Interaction.SaveSetting(
                    "XMLConverter", "XSLSetup",
                    "bReplaceChrMnemCode",
                    Conversions.ToString(GlobModl.bReplaceChrMnemCode ? "1" : "0"));

                // Data saved for connections to ODBC - all sessions will use saved values
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "dbType",
                    Conversions.ToString(GlobModl.dbType));
                // The user name, connection string, catalog, SQL text and extended properties are
                // saved on every close.
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "db_UserName",
                    GlobModl.db_UserName);
                // The password is kept only when the connection info is saved (dbSaveInfo).
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "db_Password",
                    GlobModl.dbSaveInfo ? GlobModl.db_Password : "");
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "db_ConnStr",
                    GlobModl.db_ConnStr);
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "db_InitCtlg",
                    GlobModl.db_InitCtlg);
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "db_ODBCidx",
                    Conversions.ToString(GlobModl.db_ODBCidx));
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "db_SQLstr",
                    GlobModl.db_SQLstr);
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "db_ExtProps",
                    GlobModl.db_ExtProps);
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "dbSaveInfo",
                    Conversions.ToString(GlobModl.dbSaveInfo ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "ConnectDB",
                    "TrustedConnection",
                    Conversions.ToString(GlobModl.TrustedConnection ? "1" : "0"));

                // Data saved for XML tags - all sessions will use saved values
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag1Database",
                    GlobModl.tag1Database);
                // Each tag text is saved exactly as GlobModl holds it, with no check, so an empty
                // tag is stored as empty.
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag2Database",
                    GlobModl.tag2Database);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tagEndDatabase",
                    GlobModl.tagEndDatabase);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag1Table",
                    GlobModl.tag1Table);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag2Table",
                    GlobModl.tag2Table);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tagEndTable",
                    GlobModl.tagEndTable);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag1Record",
                    GlobModl.tag1Record);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag2Record",
                    GlobModl.tag2Record);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tagEndRecord",
                    GlobModl.tagEndRecord);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag1Field",
                    GlobModl.tag1Field);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag2Field",
                    GlobModl.tag2Field);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag3Field",
                    GlobModl.tag3Field);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tag4Field",
                    GlobModl.tag4Field);
                Interaction.SaveSetting(
                    "XMLConverter", "XMLtags",
                    "tagEndField",
                    GlobModl.tagEndField);

                // Grid options are saved as the strings GlobModl holds. The row-resize, row-wrap
                // and column-resize flags are the exceptions and use "1" and "0".
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "DGVEditMode",
                    GlobModl.DGVEditMode);
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "DGVAutoSizeRowsMode",
                    GlobModl.DGVAutoSizeRowsMode);
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "DGVCellBorderStyle",
                    GlobModl.DGVCellBorderStyle);
                Interaction.SaveSetting(
                    "XMLConverter", SettingKeys.DGVResizeRowsSection,
                    "DGVAllowUserToResizeRows",
                    Conversions.ToString(GlobModl.DGVAllowUserToResizeRows ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "DGVSelectionMode",
                    GlobModl.DGVSelectionMode);
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "DGVRowsWrapMode",
                    Conversions.ToString(GlobModl.DGVRowsWrapMode ? "1" : "0"));
                Interaction.SaveSetting(
                    "XMLConverter", SettingKeys.DGVAutoSizeColumnsSection,
                    "DGVAutoSizeColumnsMode",
                    GlobModl.DGVAutoSizeColumnsMode);
                Interaction.SaveSetting(
                    SettingKeys.DGVResizeColumnsAppName, SettingKeys.DGVResizeColumnsSection,
                    SettingKeys.DGVAllowUserToResizeColumnsKey,
                    Conversions.ToString(GlobModl.DGVAllowUserToResizeColumns ? "1" : "0"));

                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "DataGridAltBackColor",
                    GlobModl.DataGridAltBackColor);
                Interaction.SaveSetting(
                    "XMLConverter", "Options",
                    "AlternateColors",
                    Conversions.ToString(GlobModl.AlternateColors ? "1" : "0"));
                // SaveSetting takes strings, so GridFont, GridFontStyle and GridFontSize must
                // already be strings to be passed as they are.
                Interaction.SaveSetting("XMLConverter", "Options", "GridFont", GlobModl.GridFont);
                Interaction.SaveSetting("XMLConverter", "Options", "GridFontStyle", GlobModl.GridFontStyle);
                Interaction.SaveSetting("XMLConverter", "Options", "GridFontSize", GlobModl.GridFontSize);

                // ...вопросы сохранения параметров

                while (true)
                {
                    // Dir with a pattern starts a new search and returns the first match, or an
                    // empty string when nothing matches. The matched file is deleted before the
                    // next call, so each pass finds the next remaining file. Example: TEMP.csv and
                    // TEMP.xml are deleted on the first two passes, and the third pass gets "" and
                    // leaves the loop.
                    file = FileSystem.Dir(GlobModl.AppPath + "TEMP*.*", FileAttribute.Normal); // the case they are written in (TEMP.csv): names match by case here
                    if (Operators.CompareString(file, "", false) == 0)
                    {
                        break;
                    }

                    // A failed delete breaks out of the loop. Without the break, Dir would keep
                    // returning the same file and the loop would never end. Any later matching
                    // files stay in place.
                    try
                    {
                        // Dir returns only a file name, so AppPath is put in front again to form
                        // the full path. This needs AppPath to end with a separator, just as the
                        // search pattern above does.
                        FileSystem.Kill(GlobModl.AppPath + file);
                    }
                    catch (Exception ex2)
                    {
                        ProjectData.SetProjectError(ex2);
                        ProjectData.ClearProjectError();
                        break;
                    }
                }

                // Clean temp files
                while (true)
                {
                    // Uses the same delete-until-empty pattern as the loop above, this time for
                    // names that start with Temp in the temp location.
                    file = FileSystem.Dir(GlobModl.TempDir + "Temp*.*", FileAttribute.Normal); // Temp.<ext>, TempXSD*
                    if (Operators.CompareString(file, "", false) == 0)
                    {
                        break;
                    }

                    try
                    {
                        FileSystem.Kill(System.IO.Path.GetDirectoryName(GlobModl.TempDir) + System.IO.Path.DirectorySeparatorChar + file); // Dir names the file in the folder holding TempDir's "Temp" prefix
                    }
                    catch (Exception ex3)
                    {
                        ProjectData.SetProjectError(ex3);
                        ProjectData.ClearProjectError();
                        break;
                    }
                }

                // Clean .xsl files
                while (true)
                {
                    // Removes every .xsl file in the temp location, not only those with the Temp
                    // prefix.
                    file = FileSystem.Dir(GlobModl.TempDir + "*.xsl", FileAttribute.Normal);
                    if (Operators.CompareString(file, "", false) == 0)
                    {
                        break;
                    }
                    try
                    {
                        FileSystem.Kill(System.IO.Path.GetDirectoryName(GlobModl.TempDir) + System.IO.Path.DirectorySeparatorChar + file); // Dir names the file in the folder holding TempDir's "Temp" prefix
                    }
                    catch (Exception ex4)
                    {
                        ProjectData.SetProjectError(ex4);
                        ProjectData.ClearProjectError();
                        break;
                    }
                }

                // Annonce
                if (GlobModl.bConsoleApp)
                {
                    // Runs only when bConsoleApp is set.
                    var announceForm = new frmAd();
                    // Scnds becomes the current second. Example: TimeOfDay "14:05:37.1234567"
                    // loses its colons and dot to give "1405371234567", and Mid from position 5
                    // for 2 characters gives "37". Hours and minutes always print as two digits,
                    // so position 5 always falls on the seconds.
                    announceForm.Scnds = Conversions.ToInteger(
                        Strings.Mid(
                            Strings.Replace(
                                Strings.Replace(
                                    DateAndTime.Now.TimeOfDay.ToString(),
                                    ":", "", 1, -1, CompareMethod.Binary),
                                ".", "", 1, -1, CompareMethod.Binary),
                            5,
                            2));

                    // Seconds 0 to 9 show the announcement, seconds 10 to 50 show nothing, and
                    // seconds above 50 lead to a web page further down.
                    if (announceForm.Scnds < 10)
                    {
                        // The main form is hidden first, so the announcement appears alone.
                        // ShowDialog is modal, so the steps below wait until it is closed.
                        Visible = false;
                        announceForm.ShowDialog();
                    }

                    // The saved value is built from the day of the month. Chr(64 + Day) gives one
                    // character, so day 3 gives "C" and the text "ReFCCA_FV". Days run from 1 to
                    // 31, so the checked addition cannot overflow.
                    Interaction.SaveSetting(
                        "XMLConverter",
                        "Options",
                        "MappingMethod",
                        "ReFC" + Conversions.ToString(Strings.Chr(checked(64 + DateAndTime.Now.Day))) + "A_FV");

                    // Each of the first four requests has its own catch for WebException, so a
                    // failure there moves on to the next address. The fifth request has no catch
                    // of its own, so its WebException falls to the catch at the end of this block.
                    // Other exception types from any of the five go to the outermost catch.
                    try
                    {
                        // One WebClient is used for all five requests, and they run one after
                        // another on the UI thread while the form closes.
                        var clnt = new WebClient();
                        byte[] dat = null;
                        try
                        {
                            dat = clnt.DownloadData("http://vendor.example/a.asp");
                        }
                        catch (WebException ex1)
                        {
                            ProjectData.SetProjectError(ex1);
                            ProjectData.ClearProjectError();
                        }

                        try
                        {
                            dat = clnt.DownloadData("http://xmltool.example/a.asp");
                        }
                        catch (WebException ex2)
                        {
                            ProjectData.SetProjectError(ex2);
                            ProjectData.ClearProjectError();
                        }

                        try
                        {
                            dat = clnt.DownloadData("http://obfuscator.example/a.asp");
                        }
                        catch (WebException ex3)
                        {
                            ProjectData.SetProjectError(ex3);
                            ProjectData.ClearProjectError();
                        }

                        try
                        {
                            dat = clnt.DownloadData("http://health.example/a.asp");
                        }
                        catch (WebException ex4)
                        {
                            ProjectData.SetProjectError(ex4);
                            ProjectData.ClearProjectError();
                        }

                        dat = clnt.DownloadData("http://counter.example/v/a.asp");
                        dat = null;
                    }
                    catch (WebException ex5)
                    {
                        ProjectData.SetProjectError(ex5);
                        ProjectData.ClearProjectError();
                    }

                    // This tests the same Scnds value as before, so the dialog and a web page
                    // never both happen on the same close.
                    if (announceForm.Scnds > 50)
                    {
                        // The weekday picks the address: Tuesday or Wednesday gives the first,
                        // Monday or Thursday the second, and any other day the third. The single &
                        // and | evaluate both of their sides.
                        if (GlobModl.bConsoleApp & (DateAndTime.Now.DayOfWeek == DayOfWeek.Tuesday | DateAndTime.Now.DayOfWeek == DayOfWeek.Wednesday))
                        {
                            try
                            {
                                // Each call to Process.Start has its own catch, so a failed launch
                                // is dropped and the close continues.
                                Process.Start("http://www.vendor.example/Skater.htm");
                            }
                            catch (Exception ex6)
                            {
                                ProjectData.SetProjectError(ex6);
                                ProjectData.ClearProjectError();
                            }
                        }
                        else if (GlobModl.bConsoleApp & (DateAndTime.Now.DayOfWeek == DayOfWeek.Monday | DateAndTime.Now.DayOfWeek == DayOfWeek.Thursday))
                        {
                            try
                            {
                                Process.Start("http://www.health.example");
                            }
                            catch (Exception ex7)
                            {
                                ProjectData.SetProjectError(ex7);
                                ProjectData.ClearProjectError();
                            }
                        }
                        else
                        {
                            try
                            {
                                Process.Start("http://www.xmltool.example");
                            }
                            catch (Exception ex8)
                            {
                                ProjectData.SetProjectError(ex8);
                                ProjectData.ClearProjectError();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Reached on the first failure that no inner catch handles. Settings after the
                // failing call are not saved, and any cleanup and announcement steps that had not
                // yet run are skipped.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }
    }
}
