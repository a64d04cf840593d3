using System;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;

namespace XMLConverter
{
    public partial class frmMain : Form
    {
        private void LoadSettings()
        {
            string value;
            try
            {
                RegistryKey softwareKey = Registry.LocalMachine;
                string[] names = softwareKey.GetSubKeyNames();
                bool missing = true;
                for (int index = 0; index < names.Length; index++)
                {
                    if (names[index] == "SOFTWARE")
                    {
                        missing = false;
                        break;
                    }
                }
                if (missing)
                {
                    softwareKey.CreateSubKey("SOFTWARE");
                }
                softwareKey = Registry.LocalMachine.OpenSubKey("SOFTWARE", true);

                names = softwareKey.GetSubKeyNames();
                missing = true;
                for (int index = 0; index < names.Length; index++)
                {
                    if (names[index] == "DrareRen")
                    {
                        missing = false;
                        break;
                    }
                }
                if (missing)
                {
                    softwareKey.CreateSubKey("DrareRen");
                }
                RegistryKey companyKey = softwareKey.OpenSubKey("DrareRen", true);

                names = companyKey.GetSubKeyNames();
                missing = true;
                for (int index = 0; index < names.Length; index++)
                {
                    if (names[index] == "XMLConverter")
                    {
                        missing = false;
                        break;
                    }
                }
                if (missing)
                {
                    companyKey.CreateSubKey("XMLConverter");
                }
                RegistryKey productKey = companyKey.OpenSubKey("XMLConverter", true);
                productKey.SetValue("rootDir", Application.ExecutablePath);

                missing = true;
                for (int index = 0; index < names.Length; index++)
                {
                    if (names[index] == "XMLFoxAdvance")
                    {
                        missing = false;
                        break;
                    }
                }
                if (missing)
                {
                    companyKey.CreateSubKey("XMLFoxAdvance");
                }
                productKey = companyKey.OpenSubKey("XMLFoxAdvance", true);

                names = productKey.GetValueNames();
                missing = true;
                for (int index = 0; index < names.Length; index++)
                {
                    if (names[index] == "rootDir")
                    {
                        missing = false;
                        break;
                    }
                }

                string foxDir = Strings.Replace(Strings.Replace(Application.ExecutablePath, "XMLConverter.exe", "XMLFox\\", 1, -1, CompareMethod.Binary), "XMLCON~1.EXE", "XMLFox\\", 1, -1, CompareMethod.Binary);
                if (missing)
                {
                    productKey.SetValue("rootDir", foxDir + "XMLFoxAdvance.exe");
                }
                else
                {
                    string storedDir = Strings.Replace(Strings.Replace(Conversions.ToString(productKey.GetValue("rootDir")), "XMLFoxAdvance.exe", "", 1, -1, CompareMethod.Binary), "XMLFOX~1.EXE", "", 1, -1, CompareMethod.Binary);
                    string[] found = Directory.Exists(storedDir) ? Directory.GetFiles(storedDir, "XMLFoxAdvance.exe") : new string[0];
                    if (found.GetUpperBound(0) < 0)
                    {
                        productKey.SetValue("rootDir", foxDir + "XMLFoxAdvance.exe");
                    }
                }
            }
            catch (Exception)
            {
            }

            value = Interaction.GetSetting("XMLConverter", "Options", "MultipleTables", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "Options", "MultipleTables", value);
            }
            GlobModl.MultipleTables = value == "1";
            tvwData.CheckBoxes = GlobModl.MultipleTables;
            DataGridView1.Visible = !GlobModl.MultipleTables;
            BindingNavigator1.Visible = !GlobModl.MultipleTables;
            btnOptions.Image = _imagingVariables.StringImage(_imagingVariables.gifPreferences);
            btnOptions.ImageScaling = ToolStripItemImageScaling.None;
            btnOptions.Enabled = false;
            btnPrint.Image = _imagingVariables.StringImage(_imagingVariables.gifPrint);
            btnPrint.ImageScaling = ToolStripItemImageScaling.None;
            btnPrint.Enabled = false;
            btnFilter.Image = _imagingVariables.StringImage(_imagingVariables.gifFilter);
            btnFilter.ImageScaling = ToolStripItemImageScaling.None;
            btnFilter.Enabled = false;
            if (GlobModl.MultipleTables)
            {
                DataGrid1.Dock = DockStyle.Fill;
                DataGridView1.Dock = DockStyle.None;
                DataGridView1.Visible = false;
                BindingNavigator1.Visible = false;
            }
            else
            {
                DataGrid1.Dock = DockStyle.None;
                DataGridView1.Dock = DockStyle.Bottom;
                DataGridView1.Visible = true;
                BindingNavigator1.Visible = true;
            }
            value = Interaction.GetSetting("XMLConverter", "Options", "allowXSL", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "allowXSL", value);
            }
            GlobModl.allowXSL = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "SetTransX", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "SetTransX", value);
            }
            GlobModl.SetTransX = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "Scenario", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "Options", "Scenario", value);
            }
            GlobModl.Scenario = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "XSD", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "Options", "XSD", value);
            }
            GlobModl.XSD = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "EncodeLow", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "Options", "EncodeLow", value);
            }
            GlobModl.EncodeLow = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "Delimited", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "Options", "Delimited", value);
            }
            GlobModl.Delimited = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "DelimitedChr", "");
            if (value == "")
            {
                value = ";";
                Interaction.SaveSetting("XMLConverter", "Options", "DelimitedChr", value);
            }
            GlobModl.DelimitedChr = value;
            value = Interaction.GetSetting("XMLConverter", "Options", "DateTimeCellFormat", "");
            if (value == "")
            {
                value = "3";
                Interaction.SaveSetting("XMLConverter", "Options", "DateTimeCellFormat", value);
            }
            GlobModl.DateTimeCellFormat = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Options", "EmptyTags", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "Options", "EmptyTags", value);
            }
            GlobModl.EmptyTags = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "WritMeth", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "WritMeth", value);
            }
            GlobModl.WritMeth = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Options", "MappingMethod", "");
            if (value == "")
            {
                value = "ReFC0A_FV";
                Interaction.SaveSetting("XMLConverter", "Options", "MappingMethod", value);
                GlobModl.today = true;
            }
            else
            {
                string dayMark = Strings.Mid(value, 5, 1);
                DateTime now = DateAndTime.Now;
                GlobModl.today = dayMark != Strings.Chr(64 + now.Day).ToString();
            }
            value = Interaction.GetSetting("XMLConverter", "Options", "MappMeth", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "MappMeth", value);
            }
            GlobModl.MappMeth = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Options", "WordWdth", "");
            if (value == "")
            {
                value = "80";
                Interaction.SaveSetting("XMLConverter", "Options", "WordWdth", value);
            }
            GlobModl.WordWdth = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Options", "RidDBtags", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "RidDBtags", value);
            }
            GlobModl.RidDBtags = value == "1";
            headerHeight = checked(lblSource.Height + pnlTop.Height + MainMenu1.Height + 5);

            value = Interaction.GetSetting("XMLConverter", "Positions", "OpenFiltIn", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Positions", "OpenFiltIn", value);
            }
            GlobModl.OpenFiltIn = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Positions", "frmHeight", "");
            if (value == "")
            {
                value = "356";
                Interaction.SaveSetting("XMLConverter", "Positions", "frmHeight", value);
            }
            savedHeight = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Positions", "frmWidth", "");
            if (value == "")
            {
                value = "624";
                Interaction.SaveSetting("XMLConverter", "Positions", "frmWidth", value);
            }
            savedWidth = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Positions", "pnlLHeight", "");
            if (value == "")
            {
                value = "268";
                Interaction.SaveSetting("XMLConverter", "Positions", "pnlLHeight", value);
            }
            savedLeftPanelHeight = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Positions", "pnlLWidth", "");
            if (value == "")
            {
                value = "310";
                Interaction.SaveSetting("XMLConverter", "Positions", "pnlLWidth", value);
            }
            savedLeftPanelWidth = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Positions", "pnlRWidth", "");
            if (value == "")
            {
                value = "303";
                Interaction.SaveSetting("XMLConverter", "Positions", "pnlRWidth", value);
            }
            savedRightPanelWidth = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Positions", "WindState", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "Positions", "WindState", value);
            }
            savedWindowState = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Positions", "WindTop", "");
            if (value == "")
            {
                value = "80";
                Interaction.SaveSetting("XMLConverter", "Positions", "WindTop", value);
            }
            savedTop = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Positions", "Windleft", "");
            if (value == "")
            {
                value = "80";
                Interaction.SaveSetting("XMLConverter", "Positions", "Windleft", value);
            }
            savedLeft = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "Positions", "XlsConvertMode", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Positions", "XlsConvertMode", value);
            }
            GlobModl.XlsConvertMode = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "allowHdr", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "allowHdr", value);
            }
            GlobModl.allowHdr = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "OfficeWord", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "OfficeWord", value);
            }
            GlobModl.OfficeWord = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "FastXls", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "FastXls", value);
            }
            GlobModl.FastXls = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "UTF8", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "UTF8", value);
            }
            GlobModl.UTF8 = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "ShowWelcome", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "ShowWelcome", value);
            }
            GlobModl.ShowWelcome = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "AnnonceDoNotShow", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "Options", "AnnonceDoNotShow", value);
            }
            GlobModl.AnnonceDoNotShow = value == "1";
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "EditFont", "");
            if (value == "")
            {
                value = GlobModl.EditFont;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "EditFont", value);
            }
            GlobModl.EditFont = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "EditStyle", "");
            if (value == "")
            {
                value = GlobModl.EditStyle;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "EditStyle", value);
            }
            GlobModl.EditStyle = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "EditSize", "");
            if (value == "")
            {
                value = GlobModl.EditSize;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "EditSize", value);
            }
            GlobModl.EditSize = value;
            value = Interaction.GetSetting("XMLConverter", "Find", "FindList", "");
            if (value == "")
            {
                value = GlobModl.FindList;
                Interaction.SaveSetting("XMLConverter", "Find", "FindList", value);
            }
            GlobModl.FindList = value;
            value = Interaction.GetSetting("XMLConverter", "Find", "FindReplaceList", "");
            if (value == "")
            {
                value = GlobModl.FindReplaceList;
                Interaction.SaveSetting("XMLConverter", "Find", "FindReplaceList", value);
            }
            GlobModl.FindReplaceList = value;

            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "TitleFont", "");
            if (value == "")
            {
                value = GlobModl.TitleFont;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "TitleFont", value);
            }
            GlobModl.TitleFont = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "TitleFClr", "");
            if (value == "")
            {
                value = GlobModl.TitleFClr;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "TitleFClr", value);
            }
            GlobModl.TitleFClr = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "TitleBClr", "");
            if (value == "")
            {
                value = GlobModl.TitleBClr;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "TitleBClr", value);
            }
            GlobModl.TitleBClr = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "TitleStyle", "");
            if (value == "")
            {
                value = GlobModl.TitleStyle;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "TitleStyle", value);
            }
            GlobModl.TitleStyle = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "TitleSize", "");
            if (value == "")
            {
                value = GlobModl.TitleSize;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "TitleSize", value);
            }
            GlobModl.TitleSize = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "OddFont", "");
            if (value == "")
            {
                value = GlobModl.OddFont;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "OddFont", value);
            }
            GlobModl.OddFont = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "OddFClr", "");
            if (value == "")
            {
                value = GlobModl.OddFClr;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "OddFClr", value);
            }
            GlobModl.OddFClr = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "OddBClr", "");
            if (value == "")
            {
                value = GlobModl.OddBClr;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "OddBClr", value);
            }
            GlobModl.OddBClr = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "OddStyle", "");
            if (value == "")
            {
                value = GlobModl.OddStyle;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "OddStyle", value);
            }
            GlobModl.OddStyle = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "OddSize", "");
            if (value == "")
            {
                value = GlobModl.OddSize;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "OddSize", value);
            }
            GlobModl.OddSize = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "EvenFont", "");
            if (value == "")
            {
                value = GlobModl.EvenFont;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "EvenFont", value);
            }
            GlobModl.EvenFont = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "EvenFClr", "");
            if (value == "")
            {
                value = Conversions.ToString(GlobModl.EvenFClr);
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "EvenFClr", value);
            }
            GlobModl.EvenFClr = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "EvenBClr", "");
            if (value == "")
            {
                value = Conversions.ToString(GlobModl.EvenBClr);
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "EvenBClr", value);
            }
            GlobModl.EvenBClr = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "EvenStyle", "");
            if (value == "")
            {
                value = GlobModl.EvenStyle;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "EvenStyle", value);
            }
            GlobModl.EvenStyle = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "EvenSize", "");
            if (value == "")
            {
                value = GlobModl.EvenSize;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "EvenSize", value);
            }
            GlobModl.EvenSize = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "BgClr", "");
            if (value == "")
            {
                value = GlobModl.BgClr;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "BgClr", value);
            }
            GlobModl.BgClr = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "BorderClr", "");
            if (value == "")
            {
                value = GlobModl.BorderClr;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "BorderClr", value);
            }
            GlobModl.BorderClr = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "BorderClrLgt", "");
            if (value == "")
            {
                value = GlobModl.BorderClrLgt;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "BorderClrLgt", value);
            }
            GlobModl.BorderClrLgt = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "BorderClrDrk", "");
            if (value == "")
            {
                value = GlobModl.BorderClrDrk;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "BorderClrDrk", value);
            }
            GlobModl.BorderClrDrk = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "BorderW", "");
            if (value == "")
            {
                value = GlobModl.BorderW;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "BorderW", value);
            }
            GlobModl.BorderW = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "CellP", "");
            if (value == "")
            {
                value = GlobModl.CellP;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "CellP", value);
            }
            GlobModl.CellP = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "CellS", "");
            if (value == "")
            {
                value = GlobModl.CellS;
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "CellS", value);
            }
            GlobModl.CellS = value;
            value = Interaction.GetSetting("XMLConverter", "XSLSetup", "bReplaceChrMnemCode", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "XSLSetup", "bReplaceChrMnemCode", value);
            }
            GlobModl.bReplaceChrMnemCode = value == "1";
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "dbType", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "dbType", value);
            }
            GlobModl.dbType = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "db_UserName", "");
            if (value == "")
            {
                value = GlobModl.db_UserName;
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "db_UserName", value);
            }
            GlobModl.db_UserName = value;
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "db_Password", "");
            if (value == "")
            {
                value = GlobModl.db_Password;
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "db_Password", value);
            }
            GlobModl.db_Password = value;
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "db_ConnStr", "");
            if (value == "")
            {
                value = GlobModl.db_ConnStr;
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "db_ConnStr", value);
            }
            GlobModl.db_ConnStr = value;
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "db_InitCtlg", "");
            if (value == "")
            {
                value = GlobModl.db_InitCtlg;
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "db_InitCtlg", value);
            }
            GlobModl.db_InitCtlg = value;
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "db_ODBCidx", "");
            if (value == "")
            {
                value = Conversions.ToString(GlobModl.db_ODBCidx);
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "db_ODBCidx", value);
            }
            GlobModl.db_ODBCidx = Conversions.ToInteger(value);
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "db_SQLstr", "");
            if (value == "")
            {
                value = GlobModl.db_SQLstr;
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "db_SQLstr", value);
            }
            GlobModl.db_SQLstr = value;
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "db_ExtProps", "");
            if (value == "")
            {
                value = GlobModl.db_ExtProps;
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "db_ExtProps", value);
            }
            GlobModl.db_ExtProps = value;
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "dbSaveInfo", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "dbSaveInfo", value);
            }
            GlobModl.dbSaveInfo = value == "1";
            value = Interaction.GetSetting("XMLConverter", "ConnectDB", "TrustedConnection", "");
            if (value == "")
            {
                value = "0";
                Interaction.SaveSetting("XMLConverter", "ConnectDB", "TrustedConnection", value);
            }
            GlobModl.TrustedConnection = value == "1";
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag1Database", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tag1Database;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag1Database", value);
            }
            GlobModl.tag1Database = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag2Database", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tag2Database;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag2Database", value);
            }
            GlobModl.tag2Database = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tagEndDatabase", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tagEndDatabase;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tagEndDatabase", value);
            }
            GlobModl.tagEndDatabase = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag1Table", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tag1Table;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag1Table", value);
            }
            GlobModl.tag1Table = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag2Table", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tag2Table;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag2Table", value);
            }
            GlobModl.tag2Table = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tagEndTable", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tagEndTable;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tagEndTable", value);
            }
            GlobModl.tagEndTable = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag1Record", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tag1Record;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag1Record", value);
            }
            GlobModl.tag1Record = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag2Record", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tag2Record;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag2Record", value);
            }
            GlobModl.tag2Record = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tagEndRecord", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tagEndRecord;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tagEndRecord", value);
            }
            GlobModl.tagEndRecord = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag1Field", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tag1Field;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag1Field", value);
            }
            GlobModl.tag1Field = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag2Field", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tag2Field;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag2Field", value);
            }
            GlobModl.tag2Field = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag3Field", "qwe_(7&_35");
            if (value == "qwe_(7&_35")
            {
                value = GlobModl.tag3Field;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag3Field", value);
            }
            GlobModl.tag3Field = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tag4Field", "qwe_(7&_45");
            if (value == "qwe_(7&_45")
            {
                value = GlobModl.tag4Field;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tag4Field", value);
            }
            GlobModl.tag4Field = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtags", "tagEndField", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = GlobModl.tagEndField;
                Interaction.SaveSetting("XMLConverter", "XMLtags", "tagEndField", value);
            }
            GlobModl.tagEndField = value;
            value = Interaction.GetSetting("XMLConverter", "XMLtagsSchemas", "Default Schema", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = "database name=\u0001SourceDBName\u0002table name=\u0003SourceTableName\u0004\u0005SourceTableName\u0006\u0007SourceColName\u0008\t\n";
                Interaction.SaveSetting("XMLConverter", "XMLtagsSchemas", "Default Schema", value);
            }
            value = Interaction.GetSetting("XMLConverter", "XMLtagsSchemas", "Schema for Excel workbooks", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = "workbook name=\u0001SourceDBName\u0002worksheet name=\u0003SourceTableName\u0004\u0005SourceTableName\u0006\u0007SourceColName\u0008\t\n";
                Interaction.SaveSetting("XMLConverter", "XMLtagsSchemas", "Schema for Excel workbooks", value);
            }
            value = Interaction.GetSetting("XMLConverter", "XMLtagsSchemas", "TransX tags Schema", "qwe_(7&_25");
            if (value == "qwe_(7&_25")
            {
                value = "database name=\u0001SourceDBName\u0002table name=\u0003SourceTableName\u0004row\u0005\u0006col name=\u0007SourceColName\u0008\t\n";
                Interaction.SaveSetting("XMLConverter", "XMLtagsSchemas", "TransX tags Schema", value);
            }
            value = Interaction.GetSetting("XMLConverter", "Options", "DGVEditMode", "");
            if (value == "")
            {
                value = "EditOnEnter";
                Interaction.SaveSetting("XMLConverter", "Options", "DGVEditMode", value);
            }
            GlobModl.DGVEditMode = value;
            value = Interaction.GetSetting("XMLConverter", "Options", "DGVAutoSizeRowsMode", "");
            if (value == "")
            {
                value = "DisplayedCellsExceptHeaders";
                Interaction.SaveSetting("XMLConverter", "Options", "DGVAutoSizeRowsMode", value);
            }
            GlobModl.DGVAutoSizeRowsMode = value;
            value = Interaction.GetSetting("XMLConverter", "Options", "DGVCellBorderStyle", "");
            if (value == "")
            {
                value = "SunkenVertical";
                Interaction.SaveSetting("XMLConverter", "Options", "DGVCellBorderStyle", value);
            }
            GlobModl.DGVCellBorderStyle = value;
            value = Interaction.GetSetting("XMLConverter", "Options", "DGVAllowUserToResizeRows", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "DGVAllowUserToResizeRows", value);
            }
            GlobModl.DGVAllowUserToResizeRows = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "DGVSelectionMode", "");
            if (value == "")
            {
                value = "FullRowSelect";
                Interaction.SaveSetting("XMLConverter", "Options", "DGVSelectionMode", value);
            }
            GlobModl.DGVSelectionMode = value;
            value = Interaction.GetSetting("XMLConverter", "Options", "DGVRowsWrapMode", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "DGVRowsWrapMode", value);
            }
            GlobModl.DGVRowsWrapMode = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "DGVAutoSizeColumnsMode", "");
            if (value == "")
            {
                value = "AllCellsExceptHeader";
                Interaction.SaveSetting("XMLConverter", "Options", "DGVAutoSizeColumnsMode", value);
            }
            GlobModl.DGVAutoSizeColumnsMode = value;
            value = Interaction.GetSetting("XMLConverter", "Options", "DGVAllowUserToResizeColumns", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "DGVAllowUserToResizeColumns", value);
            }
            GlobModl.DGVAllowUserToResizeColumns = value == "1";
            value = Interaction.GetSetting("XMLConverter", "Options", "DataGridAltBackColor", "");
            if (value == "")
            {
                value = "-2894893";
                Interaction.SaveSetting("XMLConverter", "Options", "DataGridAltBackColor", value);
            }
            GlobModl.DataGridAltBackColor = value;
            value = Interaction.GetSetting("XMLConverter", "Options", "AlternateColors", "");
            if (value == "")
            {
                value = "1";
                Interaction.SaveSetting("XMLConverter", "Options", "AlternateColors", value);
            }

            GlobModl.AlternateColors = value == "1";
            GlobModl.GridFont = Interaction.GetSetting("XMLConverter", "Options", "GridFont", GlobModl.GridFont);
            GlobModl.GridFontStyle = Interaction.GetSetting("XMLConverter", "Options", "GridFontStyle", GlobModl.GridFontStyle);
            GlobModl.GridFontSize = Interaction.GetSetting("XMLConverter", "Options", "GridFontSize", GlobModl.GridFontSize);
            ApplyGridSettings();
        }
    }
}
