using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.IO.Compression;
using System.Windows.Forms;
using System.Xml;
using ExcelDataReader;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
	// Opening a file source (File > Open Data Source, toolbar Open Source): the pieces Load_Data,
	// Txt2Mdb and tvwData_AfterSelect call.
	public partial class frmMain
	{
		// Loads the table being added to the tree, so Load_Data can count its columns and rows.
		// Every row is read, not only counted: a value that cannot be read (text in a Date column)
		// fails the load here, before the table's properties are listed.
		private void Table_Load()
		{
			dset = ReadTable(SelectAll(), objConn);
		}

		// Reads the clicked table into dsSource for the grid.
		private void FillTable()
		{
			dsSource = ReadTable(SelectAll(), new OleDbConnection(GlobModl.strConn));
		}

		// An Oracle table opened for editing: ROWID comes last, ADODataBase stays open for the writes
		// and the table's Prefix "Table" lets SaveCellToDatabase save its cells.
		private void FillTableForEdit()
		{
			try
			{
				ADODataBase.Close();
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			ADODataBase = new OleDbConnection(GlobModl.strConn);
			ADODataBase.Open();
			dsSource = ReadTable("SELECT " + GlobModl.tableName + ".*, ROWID FROM " + GlobModl.tableName, ADODataBase);
			dsSource.Tables[GlobModl.tableName].Prefix = "Table";
		}

		// The query for every row of table tableName: the name in brackets (spaces, "$"), bare for
		// fType 5, as Load_Data queries a table's schema. A MySQL view (fType 7) is a query kept in
		// TableSet.accdb: arrViewText at the number in its node's tag ("View<n>", under SQLViews).
		private string SelectAll()
		{
			if (GlobModl.fType == 7)
				foreach (TreeNode view in tvwData.Nodes[0].Nodes[2].Nodes)
					if (view.Text == GlobModl.tableName) return GlobModl.arrViewText[Conversions.ToInteger(Strings.Mid(Conversions.ToString(view.Tag), 5))];
			return "SELECT * FROM " + ((GlobModl.fType == 5) ? "" : "[") + GlobModl.tableName + ((GlobModl.fType == 5) ? "" : "]");
		}

		// The query's rows as table tableName of a new DataSet.
		private DataSet ReadTable(string sql, OleDbConnection connection)
		{
			OleDbDataAdapter adapter = new OleDbDataAdapter();
			adapter.TableMappings.Add("Table", GlobModl.tableName);
			adapter.SelectCommand = new OleDbCommand(sql, connection);
			DataSet dataSet = new DataSet();
			adapter.Fill(dataSet);
			return dataSet;
		}

		// The workbook's sheet names into arrSheetsList; returns their count, 0 when the file cannot
		// be read as a workbook (the connection then tells why).
		public int SheetsList()
		{
			int count = 0;
			try
			{
				using (FileStream stream = File.OpenRead(GlobModl.strPath))
				using (IExcelDataReader reader = ExcelReaderFactory.CreateReader(stream))
				{
					do
					{
						GlobModl.arrSheetsList = (string[])Utils.CopyArray(GlobModl.arrSheetsList, new string[count + 1]);
						GlobModl.arrSheetsList[count] = reader.Name;
						count = count + 1;
					}
					while (reader.NextResult());
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				count = 0;
				ProjectData.ClearProjectError();
			}
			return count;
		}

		// A file or header name as a Jet table or column name: letters, digits and "_", not
		// starting with a digit.
		public string RightFieldName(string strName)
		{
			string RightFieldName = "";
			foreach (char c in Strings.Trim(strName))
			{
				RightFieldName += char.IsLetterOrDigit(c) ? c.ToString() : "_";
			}
			if (RightFieldName == "" || char.IsDigit(RightFieldName[0]))
			{
				RightFieldName = "_" + RightFieldName;
			}
			return Strings.Left(RightFieldName, 64);
		}

		// A .docx's paragraphs into a table of TEMP_XLS.accdb named after the file, as Doc2Mdb
		// does for a .doc: lines longer than WordWdth are cut into rows of WordWdth characters.
		public bool DocX2XML()
		{
			string TabName = strFname;
			int pos = Strings.InStrRev(TabName, ".");
			if (pos > 0)
			{
				TabName = Strings.Left(TabName, pos - 1);
			}
			TabName = RightFieldName(TabName);
			try
			{
				XmlDocument document = new XmlDocument();
				using (ZipArchive archive = ZipFile.OpenRead(GlobModl.strPath))
				using (Stream stream = archive.GetEntry("word/document.xml").Open())
				{
					document.Load(stream);
				}
				XmlNamespaceManager names = new XmlNamespaceManager(document.NameTable);
				names.AddNamespace("w", "http://schemas.openxmlformats.org/wordprocessingml/2006/main");

				ShowProgress(20, GlobModl.strGLOBAL_DELETE_EXISTING_FILES);
				try
				{
					FileSystem.Kill(GlobModl.TempDir + GlobModl.JRO_MDB_NAME);
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					ProjectData.ClearProjectError();
				}
				WriteTempMdb();

				ShowProgress(50, GlobModl.strGLOBAL_CREATE_TABLE);
				OleDbConnection connection = new OleDbConnection(GlobModl.ACCESS_OPENSTR + GlobModl.TempDir + GlobModl.JRO_MDB_NAME);
				connection.Open();
				new OleDbCommand(GlobModl.strCRT_TBL + TabName + GlobModl.strGLOBAL_OPEN_PAREN + TabName + GlobModl.strGLOBAL_2ND_SQTBL + ")", connection).ExecuteNonQuery();
				OleDbCommand command = new OleDbCommand("Insert into " + TabName + " values (?)", connection);
				OleDbParameter chunk = command.Parameters.AddWithValue("?", "");
				foreach (XmlNode paragraph in document.SelectNodes("//w:body//w:p", names))
				{
					string line = paragraph.InnerText;
					int start = 1;
					do
					{
						chunk.Value = Strings.Mid(line, start, GlobModl.WordWdth);
						command.ExecuteNonQuery();
						start = start + GlobModl.WordWdth;
					}
					while (start <= Strings.Len(line));
				}
				connection.Close();
				return true;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
				return false;
			}
		}

		// Writes TEMP_XLS.accdb into TempDir for Txt2Mdb and DocX2XML: the empty database
		// MSOfficeXML.dll carries between strGLOBAL_TEXT_TO_FIND and strGLOBAL_TEXT_TO_FIND_END.
		private void WriteTempMdb()
		{
			string resource = new string(' ', (int)FileSystem.FileLen(GlobModl.AppPath + GlobModl.JRO_ZIP_STUB_NAME));
			int fileNum = FileSystem.FreeFile();
			FileSystem.FileOpen(fileNum, GlobModl.AppPath + GlobModl.JRO_ZIP_STUB_NAME, OpenMode.Binary);
			FileSystem.FileGet(fileNum, ref resource);
			FileSystem.FileClose(fileNum);
			int pos = Strings.InStr(resource, GlobModl.strGLOBAL_TEXT_TO_FIND, CompareMethod.Binary);
			FileSystem.FileOpen(fileNum, GlobModl.TempDir + GlobModl.JRO_MDB_NAME, OpenMode.Binary);
			FileSystem.FilePut(fileNum, Strings.Mid(resource, pos + 10, Strings.InStr(resource, GlobModl.strGLOBAL_TEXT_TO_FIND_END, CompareMethod.Binary) - pos - 10));
			FileSystem.FileClose(fileNum);
		}
	}

	// The strings Txt2Mdb builds its table with (the console's Txt2Mdb writes the same SQL).
	internal sealed partial class GlobModl
	{
		public const string strGLOBAL_NO_OASIS_EXE_FOUND = "TEMP.csv";
		public const string strGLOBAL_CANT_OPEN_OUTPUT_FILE = " file is empty!";
		public const string strGLOBAL_CANT_OPEN_OUTPUT_FILE_TITLE = "Error";
		public const string strGLOBAL_TAB = "TAB";
		// The separator SystemXML.exe writes after each ODBC value (the console's Txt2Mdb reads the same).
		public const string strComma = "^|^";
		public const string strGLOBAL_CSV = "CSV";
		public const string strGLOBAL_TDF = "TDF";
		public const string strGLOBAL_DELETE_EXISTING_FILES = "Delete existing files";
		public const string JRO_MDB_NAME = "TEMP_XLS.accdb";
		public const string strGLOBAL_TWO_WILD_CARDS = "*.*";
		public const string JRO_ZIP_STUB_NAME = "MSOfficeXML.dll";
		public const string strGLOBAL_NO_MDB_FILE = "The 'AccessXML.dll' library does not exist!";
		public const string strGLOBAL_NO_MDB_FILE_TITLE = "Error";
		public const string strGLOBAL_TEXT_TO_FIND = "^0^\0\u0002^7^\0\u0003";
		public const string strGLOBAL_TEXT_TO_FIND_END = "^DOCX^\0\u0002\0\u0003";
		public const string strGLOBAL_WARNING = "Warning";
		public const string strGLOBAL_ADO_REFERENCE = "Open database";
		public const string ACCESS_OPENSTR = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=";
		public const string strGLOBAL_CREATE_TABLE = "Create table";
		public const string strCRT_TBL = "Create table ";
		public const string strGLOBAL_OPEN_PAREN = " (";
		public const string strGLOBAL_2ND_SQTBL = " Text(255)";
		public const string strGLOBAL_DOUBLE_SINGLE_QUOTES = "''";
		public const string strGLOBAL_START_OLE = "\0";
		public const string strGLOBAL_END_OLE = "";
		public const string strGLOBAL_SPLIT_MARKER = "12:00:00 AM";
		public const string strGLOBAL_UNDERSCORE = "_F";
		public const string strGLOBAL_DATEFLG = "Date";
		public const string strGLOBAL_INTFLG = "Long";
		public const string strGLOBAL_TEXTFLG = "Text";
		public const string AccessQuote = "'";
		public const string strCRT_TAB = " (";
		public const string strGLOBAL_REPLACE_TEXT = "_fielD_";
		public const string strGLOBAL_NO_CREATE_TABLE_TITLE = "Create table";
		public const string EOF_Marker = "\n";
		public const string strGLOBAL_END_INSERT = "')";
		public const string strGLOBAL_INSERT_INTO = "Insert into ";
		public const string strGLOBAL_MID_INSERT = " values ('";
		public const string strGLOBAL_IMPORT_DATA_TITLE = "Import data";
		public const string strGLOBAL_INSERT_MID_BATCH = " values ('";
		public const string strGLOBAL_IMPORT_DATA_BATCH_TITLE = "Import data";
		public const string strAC = "Insert into ";
	}
}
