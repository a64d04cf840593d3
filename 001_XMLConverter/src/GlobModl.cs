/*------------------------------
8.0.0.0
------------------------------*/

using System;
using System.Diagnostics;
using System.Security.AccessControl;
using System.Security.Principal;

using System.Windows.Forms;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;



namespace XMLConverter
{
	[Microsoft.VisualBasic.CompilerServices.StandardModule]
	internal sealed partial class GlobModl
	{


		public static int fType;
		public static string strConn;
		public static string strPath;
		public static string tableName;
		public static string FindString;
		public static string FindReplaceString;
		public static int FindLast;
		public static string RegTitle1;
		public static string RegTitle2;
		public static string RegTitle3;
		public static string RegTitle4;
		/// <summary>
		/// Each of these arrays starts with one null element rather than as null, so code that
		/// reads its length or index 0 gets a real array before anything fills it.
		/// </summary>
		public static string[] arrSheetsList = new string[1];
		public static string[] arrTrggText = new string[1];
		public static string[] arrProcText = new string[1];
		public static string[] arrViewText = new string[1];
		public static bool XlsConvertMode = true;
		public static bool bOleDbException = false;
		public static int WritMeth = 1;
		public static int MappMeth = 1;
		public static bool MultipleTables = false;

		public static bool bClose = false;
		public static bool allowXSL = false;
		public static bool SetTransX = true;
		public static bool Scenario = false;
		public static bool XSD = false;
		public static bool EncodeLow = false;
		public static bool EmptyTags = true;
		public static bool RidDBtags = true;
		public static bool allowHdr = false;
		public static bool OfficeWord = false;
		public static bool FastXls = false;
		public static bool UTF8 = true;
		public static bool ShowWelcome = true;
		public static int OpenFiltIn = 1;
		public static int WordWdth = 80;
		public static bool Delimited = false;
		public static string DelimitedChr = ";";
		public static int DateTimeCellFormat = 0;
		public static bool AnnonceDoNotShow = false;
		public static bool Check001 = true;
		public static bool today = true;
		/// <summary>
		/// These strings spell members of DataGridViewEditMode, DataGridViewAutoSizeRowsMode,
		/// DataGridViewCellBorderStyle, DataGridViewSelectionMode and
		/// DataGridViewAutoSizeColumnsMode. Rows use the plural AllCellsExceptHeaders and columns
		/// the singular AllCellsExceptHeader, as those enumerations do, so a text-to-enum
		/// conversion needs each spelling exactly as written.
		/// </summary>
		public static string DGVEditMode = "EditOnEnter";
		public static string DGVAutoSizeRowsMode = "AllCellsExceptHeaders";
		public static string DGVCellBorderStyle = "SunkenVertical";
		public static bool DGVAllowUserToResizeRows = true;
		public static string DGVSelectionMode = "FullRowSelect";
		public static bool DGVRowsWrapMode = true;
		public static string DGVAutoSizeColumnsMode = "AllCellsExceptHeader";
		public static bool DGVAllowUserToResizeColumns = true;

		public static bool AlternateColors = true;
		/// <summary>
		/// Lavender is a named System.Drawing color. The grid font size is held as the string "8",
		/// like every other size field here, so it must be parsed before use as a number.
		/// </summary>
		public static string DataGridAltBackColor = "Lavender";
		public static string GridFont = "Tahoma";
		public static string GridFontStyle = "Regular";
		public static string GridFontSize = "8";

		/// <summary>
		/// Font values such as "Courier, sans-serif" are written as CSS font-family lists, and the
		/// color values are plain color keywords.
		/// </summary>
		public static string TitleFont = "Courier, sans-serif";
		public static string TitleFClr = "black";
		public static string TitleBClr = "lightblue";
		public static string TitleStyle = "Regular";
		public static string TitleSize = "8";

		public static string OddFont = "Courier, sans-serif";
		public static string OddFClr = "darkblue";
		public static string OddBClr = "lightyellow";
		public static string OddStyle = "Regular";
		public static string OddSize = "8";

		public static string EvenFont = "Courier, sans-serif";
		/// <summary>
		/// Unlike the matching Title and Odd color fields, these two are typed object, so readers
		/// get a boxed string and must convert it before using it as a string.
		/// </summary>
		public static object EvenFClr = "black";
		public static object EvenBClr = "white";
		public static string EvenStyle = "Regular";
		public static string EvenSize = "8";

		public static string BgClr = "white";
		public static string BorderClr = "black";
		public static string BorderClrLgt = "white";
		public static string BorderClrDrk = "white";
		public static string BorderW = "0";
		public static string CellP = "1";
		public static string CellS = "2";
		public static bool bReplaceChrMnemCode = false;

		/// <summary>
		/// Each level (database, table, record and field) has opening text parts and an end value.
		/// The database and table openings carry a name= prefix. The record and field openings
		/// start empty, and their end values are the tag2 name between vertical bars.
		/// </summary>
		public static string tag1Database = "database name=";
		public static string tag2Database = "SourceDBName";
		public static string tagEndDatabase = "database";

		public static string tag1Table = "table name=";
		public static string tag2Table = "SourceTableName";
		public static string tagEndTable = "table";

		public static string tag1Record = "";
		public static string tag2Record = "SourceTableName";
		public static string tagEndRecord = "|SourceTableName|";

		public static string tag1Field = "";
		public static string tag2Field = "SourceColName";
		public static string tag3Field = "";
		public static string tag4Field = "";
		public static string tagEndField = "|SourceColName|";

		public static int FindTop = 200;
		public static int FindLeft = 300;
		public static bool F3pres = false;
		public static bool FindCase = false;
		public static bool FindUp = false;
		public static bool FindFound = false;
		public static int FindMode = 0;
		public static string FindList = "";
		public static string FindReplaceList = "";

		public static string EditFont = "Courier, sans-serif";
		public static string EditStyle = "Regular";
		public static string EditSize = "8";
		public static bool FileModified = false;

		public static string TreeFont = "Courier, sans-serif";
		public static string TreeFontStyle = "Regular";
		public static string TreeFontSize = "8";

		public static int dbType = 0;
		public static string db_UserName = "";
		public static string db_Password = "";
		public static string db_ConnStr = "";
		public static string db_InitCtlg = "";
		/// <summary>
		/// Starts at -1, a value that no zero-based list index can take.
		/// </summary>
		public static int db_ODBCidx = -1;
		public static string db_SQLstr = "";
		public static string db_ExtProps = "";
		public static bool dbSaveInfo = false;
		public static bool ODBCmemory = false;
		public static string ODBCDSName = "";
		public static bool TrustedConnection = false;

		public static int FirstTab = 1;

		/// <summary>
		/// Must stay above AppPath. Static initialisers run in text order, and AppPath reads ExeVersionInfo.
		/// </summary>
		private static System.Diagnostics.FileVersionInfo ExeVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath);
		/// <summary>
		/// Strips the executable's file name from its full path in three passes with binary
		/// comparison: first as recorded in OriginalFilename, then fully upper-cased, then with
		/// only its last three characters upper-cased. For example, with OriginalFilename
		/// "conv.exe" the path "C:\Tools\conv.EXE" gets through the first two passes unchanged, and
		/// the third removes "conv.EXE", leaving "C:\Tools\". A count of -1 removes every match,
		/// not only the last one.
		/// </summary>
		public static string AppPath = Strings.Replace(Strings.Replace(Strings.Replace(System.Windows.Forms.Application.ExecutablePath, ExeVersionInfo.OriginalFilename, "", 1, -1, 0), Strings.UCase(ExeVersionInfo.OriginalFilename), "", 1, -1, 0), Strings.Mid(ExeVersionInfo.OriginalFilename, 1, Strings.Len(ExeVersionInfo.OriginalFilename) - 3) + Strings.UCase(Strings.Right(ExeVersionInfo.OriginalFilename, 3)), "", 1, -1, 0);
		/// <summary>
		/// Appends \Temp to the per-user local application data folder; nothing here creates that
		/// folder.
		/// </summary>
		public static string TempDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + @"\Temp";

		public static bool bConsoleApp = true;
		public static bool bConsoleAppExprd = false;
		public static bool bRegTitle = false;

		public static bool bProEdition = false; // Professional or Standard edition
		public static string SQLScript = "Create Table ...";

		/// <summary>
		/// A bare relative file name with no folder part.
		/// </summary>
		public static string HelpDoc = @"help.pdf";

	} //sealed class

} //namespace
