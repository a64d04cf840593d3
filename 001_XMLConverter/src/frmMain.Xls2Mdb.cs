/*
 * Converts every sheet of the workbook at GlobModl.strPath into a table in workbook.mdb in TempDir
 * via OLE DB, returning true on success and false after any failure. Sheet names come from
 * SheetsList and GlobModl.arrSheetsList. If any name contains a space, the file's content is
 * copied to workbook.bak with those spaces turned into underscores, and that copy is read instead.
 * A first pass records each sheet's row count, column count and column types from the provider's
 * schema. A second pass reads each sheet row by row, derives field names, corrects types and
 * lengths, creates the table and inserts the rows. sheetInfo is indexed by sheet from 1 while
 * columnTypes is indexed from 0, so the second pass reads columnTypes[sheet - 1, ...].
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.IO.Compression;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace XMLConverter
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Takes no arguments and reads all its input from GlobModl. It returns false at the first
        /// error, showing a message box only in the preparation, copy and schema steps.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool Xls2Mdb()
        {
            string cellText = null;
            int recordTotal = 0;
            int recordCount = 0;
            // command and reader are shared across the try blocks below, and the schema step's
            // error handler releases both.
            OleDbCommand command = default;
            OleDbDataReader reader = default;
            IEnumerator rowEnumerator = default;
            IEnumerator columnEnumerator = default;
            string sourcePath = GlobModl.strPath;
            string[] rArNaMe = new string[1];
            string[] rArFm = new string[1];
            string[] rFdNaMe = new string[1];
            bool[] rMmO = new bool[1];
            string[,] sheetInfo = new string[1, 1];
            string[,] columnTypes = new string[1, 1];
            int sheetCount = 0;
            int sheet = 0;
            int row = 0;
            int column = 0;
            // Inside this checked block, integer overflow in the counters and casts below throws
            // instead of wrapping.
            checked
            {
                bool Xls2Mdb;
                try
                {
                    // The scan only records whether some sheet name contains a space; it keeps
                    // looping but stops testing once one is found.
                    var hasSpace = false;
                    // SheetsList returns the sheet count, which is also stored in SheetsInWBk; the
                    // names themselves are read from GlobModl.arrSheetsList, indexed from 0.
                    SheetsInWBk = SheetsList();
                    int lastSheet = SheetsInWBk - 1;
                    sheet = 0;
                    while (sheet <= lastSheet)
                    {
                        if (!hasSpace)
                            hasSpace = (Strings.InStr(GlobModl.arrSheetsList[sheet], " ") > 0);

                        sheet = sheet + 1;
                    }

                    if (hasSpace)
                    {
                        sourcePath = GlobModl.TempDir + "workbook.bak";
                        // The whole workbook is read as one string: a buffer of spaces as long as
                        // the file makes FileGet read every byte.
                        string content = new string(' ', (int)FileSystem.FileLen(GlobModl.strPath));
                        int fileNumber = FileSystem.FreeFile();
                        FileSystem.FileOpen(fileNumber, GlobModl.strPath, OpenMode.Binary);
                        FileSystem.FileGet(fileNumber, ref content);
                        FileSystem.FileClose(fileNumber);
                        sheet = 0;
                        while (sheet <= lastSheet)
                        {
                            // Each spaced sheet name is replaced in the raw content by its
                            // underscore form. Both strings have the same length, so the content
                            // keeps its size.
                            if (Strings.InStr(GlobModl.arrSheetsList[sheet], " ") > 0)
                                content = Strings.Replace(content, GlobModl.arrSheetsList[sheet],
                                    Strings.Replace(GlobModl.arrSheetsList[sheet], " ", "_"));

                            // The in-memory list changes as well, so later queries name the sheets
                            // exactly as they now appear in the rewritten copy.
                            GlobModl.arrSheetsList[sheet] = Strings.Replace(GlobModl.arrSheetsList[sheet], " ", "_");
                            sheet = sheet + 1;
                        }

                        try
                        {
                            // Any old copy is deleted first, because a Binary-mode write does not
                            // shorten an existing file; a missing file is not treated as an error.
                            FileSystem.Kill(sourcePath);
                        }
                        catch (Exception killError)
                        {
                            ProjectData.SetProjectError(killError);
                            ProjectData.ClearProjectError();
                        }

                        fileNumber = FileSystem.FreeFile();
                        FileSystem.FileOpen(fileNumber, sourcePath, OpenMode.Binary);
                        FileSystem.FilePut(fileNumber, content);
                        FileSystem.FileClose(fileNumber);
                    }

                    ShowProgress(10, "Stripping invalid characters");
                    sheetCount = SheetsInWBk;
                    // sheetInfo has one row per sheet starting at 1, and row 0 is unused. Its
                    // columns 1 to 4 hold the table name, row count, column count and the sheet
                    // reference used in queries. columnTypes holds up to 255 type names per sheet.
                    sheetInfo = new string[sheetCount + 1, 5];
                    columnTypes = new string[sheetCount + 1, 255];
                    sheet = 1;
                    while (sheet <= sheetCount)
                    {
                        // The table name drops "$", "'" and "#", turns "-", spaces and "." into
                        // underscores, and turns "&" into "and". For example, "Q1 Sales-East$"
                        // becomes "Q1_Sales_East".
                        sheetInfo[sheet, 1] = Strings.Replace(Strings.Replace(Strings.Replace(
                                Strings.Replace(
                                    Strings.Replace(
                                        Strings.Replace(
                                            Strings.Replace(
                                                Strings.Replace(GlobModl.arrSheetsList[sheet - 1], "$", ""), "'", ""),
                                            "#", ""),
                                        "'", ""),
                                    "-", "_"), " ", "_"), ".", "_"), "&",
                            "and");
                        // Column 4 is the sheet name plus "$", the form used to address the sheet
                        // in select statements.
                        sheetInfo[sheet, 4] = GlobModl.arrSheetsList[sheet - 1] + "$";
                        sheet = sheet + 1;
                    }
                }
                catch (Exception prepareError)
                {
                    ProjectData.SetProjectError(prepareError);
                    MessageBox.Show(prepareError.Message, "Xls2Mdb", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    Xls2Mdb = false;
                    ProjectData.ClearProjectError();
                    return Xls2Mdb;
                }

                try
                {
                    ShowProgress(15, "Copying Workbook");
                    // Any workbook.xls left in TempDir is deleted, with errors ignored, and the
                    // copy in the application folder is copied over it. If that copy is missing,
                    // the method stops with a message.
                    var tempWorkbook = new FileInfo(GlobModl.TempDir + "workbook.xls");
                    if (tempWorkbook.Exists)
                    {
                        try
                        {
                            FileSystem.Kill(GlobModl.TempDir + "workbook.xls");
                        }
                        catch (Exception killError)
                        {
                            ProjectData.SetProjectError(killError);
                            ProjectData.ClearProjectError();
                        }
                    }

                    var originalWorkbook = new FileInfo(GlobModl.AppPath + "workbook.xls");
                    if (!originalWorkbook.Exists)
                    {
                        MessageBox.Show("Original workbook file not found.  Conversion Failed!", "Xls2Mdb",
                            MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        Xls2Mdb = false;
                        return Xls2Mdb;
                    }

                    originalWorkbook.CopyTo(GlobModl.TempDir + "workbook.xls", true);
                }
                catch (Exception copyError)
                {
                    ProjectData.SetProjectError(copyError);
                    MessageBox.Show(copyError.Message, "Xls2Mdb", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    Xls2Mdb = false;
                    ProjectData.ClearProjectError();
                    return Xls2Mdb;
                }

                ShowProgress(20, "Creating Structures");
                string connString;
                // The last four characters of the source path choose the provider: ".XLS" opens
                // with Jet 4.0, anything else with ACE 12.0. The rewritten copy ends in ".bak", so
                // a workbook with spaced sheet names always opens with ACE.
                if (Operators.CompareString(Strings.UCase(Strings.Mid(sourcePath, Strings.Len(sourcePath) - 3)), ".XLS", false) == 0)
                    connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + sourcePath +
                                 ";Extended Properties=\"Excel 8.0;IMEX=1\"";
                else
                    connString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + sourcePath +
                                 ";Extended Properties=\"Excel 8.0;IMEX=1\"";

                var adapter = new OleDbDataAdapter();
                var dbWorkbook = new OleDbConnection(connString);
                dbWorkbook.Open();
                var dt = dbWorkbook.GetOleDbSchemaTable(OleDbSchemaGuid.Tables,
                                             new object[] { null, null, null, "TABLE" });
                try
                {
                    ShowProgress(25, "Defining Data Types");
                    int lastSheet = sheetCount - 1;
                    sheet = 0;
                    while (sheet <= lastSheet)
                    {
                        // In this first pass, sheets are counted from 0. Each sheet is loaded once
                        // into a DataSet to count its rows, then read again for its schema.
                        string tableName = sheetInfo[sheet + 1, 4];
                        command = new OleDbCommand("select * from [" + tableName + "]", dbWorkbook) { CommandType = CommandType.Text };
                        // The mapping gives the filled table the sheet's name, so the table can be
                        // looked up as dataSet.Tables[tableName].
                        adapter.TableMappings.Add("Table", tableName);
                        adapter.SelectCommand = command;
                        var dataSet = new DataSet(tableName);
                        adapter.Fill(dataSet);
                        sheetInfo[sheet + 1, 2] = Conversions.ToString(dataSet.Tables[tableName].Rows.Count);
                        command.Cancel();
                        command = new OleDbCommand("select * from [" + tableName + "]", dbWorkbook);
                        reader = command.ExecuteReader();
                        var schema = reader.GetSchemaTable();
                        // Each schema row describes one column, and the stored column count is
                        // capped at 254.
                        sheetInfo[sheet + 1, 3] = Conversions.ToString(schema.Rows.Count > 254 ? 254 : schema.Rows.Count);
                        column = 0;
                        // For each column, the schema's UDTTypeName value from its 8th character
                        // on is stored as that column's type in columnTypes[sheet, column].
                        rowEnumerator = schema.Rows.GetEnumerator();
                        while (rowEnumerator.MoveNext())
                        {
                            var schemaRow = (DataRow)rowEnumerator.Current;
                            columnEnumerator = schema.Columns.GetEnumerator();
                            while (columnEnumerator.MoveNext())
                            {
                                var schemaColumn = (DataColumn)columnEnumerator.Current;
                                if (Operators.CompareString(schemaColumn.ColumnName, "UDTTypeName", false) == 0)
                                    columnTypes[sheet, column] = Strings.Mid(schemaRow[schemaColumn].ToString(), 8);
                            }

                            column = column + 1;
                        }

                        adapter.Dispose();
                        command.Cancel();
                        reader.Close();
                        sheet = sheet + 1;
                    }

                    dbWorkbook.Close();
                }
                catch (Exception loadError)
                {
                    ProjectData.SetProjectError(loadError);
                    // An error whose text contains "EXTERNAL" is shown upper-cased along with
                    // GlobModl.tableName stripped of "$"; any other error is shown as is. The open
                    // objects are released before false is returned.
                    if (Strings.InStr(Strings.UCase(loadError.Message), "EXTERNAL") > 0)
                        MessageBox.Show(
                            Strings.UCase(loadError.Message) + Constants.vbCrLf + Constants.vbCrLf + "Table \"" +
                            Strings.Replace(GlobModl.tableName, "$", "") + "\" failed.",
                            "Error Converting Input File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    else
                        MessageBox.Show(loadError.Message, "Error Converting Input File", MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation);

                    adapter.Dispose();
                    command.Cancel();
                    reader?.Close();
                    dbWorkbook.Close();
                    Xls2Mdb = false;
                    ProjectData.ClearProjectError();
                    return Xls2Mdb;
                }

                ShowProgress(30, "Creating Database Schema");
                string mdbFile = "workbook" + ".mdb";

                string target = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + GlobModl.TempDir + mdbFile;

                var dbSchema = new OleDbConnection(target);
                // The workbook connection closed after the first pass is recreated, and a second
                // connection targets the database file.
                dbWorkbook = new OleDbConnection(connString);
                sheet = 1;
                while (sheet <= sheetCount)
                {
                    recordTotal = recordTotal + Conversions.ToInteger(sheetInfo[sheet, 2]);
                    sheet = sheet + 1;
                }

                // recordTotal is the total row count divided by 60 and rounded. Progress shows 30
                // plus the records written divided by recordTotal, but only while that quotient
                // stays below 60. With 600 rows recordTotal is 10, so record 250 shows 55. Totals
                // up to 30 rows round to 0, the quotient becomes infinite, and no progress is
                // shown.
                recordTotal = (int)Math.Round(recordTotal / 60d);
                try
                {
                    dbWorkbook.Open();
                    dbSchema.Open();
                    sheet = 1;
                    while (sheet <= sheetCount)
                    {
                        // rArNaMe holds each row's marker-joined values and rMmO whether the row
                        // has any non-empty cell; both are indexed by row from 1. rArFm holds each
                        // column's longest value length as text and rFdNaMe its field name; both
                        // are indexed from 0.
                        rArNaMe = new string[Conversions.ToInteger(sheetInfo[sheet, 2]) + 1];
                        rArFm = new string[Conversions.ToInteger(sheetInfo[sheet, 3]) + 1];
                        rFdNaMe = new string[Conversions.ToInteger(sheetInfo[sheet, 3]) + 1];
                        rMmO = new bool[Conversions.ToInteger(sheetInfo[sheet, 2]) + 1];

                        if (Conversions.ToDouble(sheetInfo[sheet, 2]) != 0)
                        {
                            // Without a header row, fields are named F1, F2 and so on.
                            if (GlobModl.allowHdr == false)
                            {
                                int lastField = (int)Math.Round(Conversions.ToDouble(sheetInfo[sheet, 3]) - 1d);
                                column = 0;
                                while (column <= lastField)
                                {
                                    rFdNaMe[column] = "F" + Conversions.ToString(column + 1);
                                    column = column + 1;
                                }
                            }

                            // recordCount runs across all sheets and drives the progress display
                            // above.
                            int lastRow = Conversions.ToInteger(sheetInfo[sheet, 2]);
                            row = 1;
                            while (row <= lastRow)
                            {
                                recordCount = recordCount + 1;

                                if ((double)recordCount / (double)recordTotal < 60.0d)
                                    ShowProgress((int)Math.Round(30d + (double)recordCount / (double)recordTotal),
                                        "Writing Records");

                                var tableName = sheetInfo[sheet, 4];
                                try
                                {
                                    // Each row is read on its own with a range query from column A
                                    // to the column CellColName(256) returns, both on that row. A
                                    // failure here closes both connections and returns false
                                    // without a message.
                                    command = new OleDbCommand("select * from [" + tableName + "A" + Conversions.ToString(row) + ":" +
                                                             CellColName(256) + Conversions.ToString(row) + "]",
                                        dbWorkbook);
                                    reader = command.ExecuteReader();
                                    rArNaMe[row] = "";
                                    rMmO[row] = false;
                                    reader.Read();
                                }
                                catch (Exception readError)
                                {
                                    ProjectData.SetProjectError(readError);
                                    dbWorkbook.Close();
                                    dbSchema.Close();
                                    Xls2Mdb = false;
                                    ProjectData.ClearProjectError();
                                    return Xls2Mdb;
                                }

                                int lastCell = (int)Math.Round(Conversions.ToDouble(sheetInfo[sheet, 3]) - 1d);
                                column = 0;
                                while (column <= lastCell)
                                {
                                    try
                                    {
                                        // A missing column and a database null both give an empty
                                        // cell. Otherwise XlsColDataType turns the column's type
                                        // name, from its 8th character on, into a code that picks
                                        // the reader call.
                                        if (reader.FieldCount < column + 1)
                                        {
                                            cellText = "";
                                        }
                                        else
                                        {
                                            if (reader.IsDBNull(column))
                                            {
                                                cellText = "";
                                            }
                                            else
                                            {
                                                int dataType = XlsColDataType(Strings.Mid(reader.GetDataTypeName(column), 8));
                                                // Codes below 2 are text: some character codes
                                                // become an apostrophe or hyphen. Apostrophes are
                                                // then doubled and "&" becomes "and" before the
                                                // value is placed inside an apostrophe-quoted
                                                // literal.
                                                if (dataType < 2)
                                                {
                                                    cellText = Strings.Replace(
                                                        Strings.Replace(
                                                            Strings.Replace(
                                                                Conversions.ToString(reader.GetValue(column)),
                                                                Conversions.ToString(Strings.Chr(146)), "'"),
                                                            Conversions.ToString(Strings.Chr(180)), "'"),
                                                        Conversions.ToString(Strings.Chr(150)), "-");
                                                    cellText = Strings.Replace(cellText, "'", "''");
                                                    cellText = Strings.Replace(cellText, "&", "and");
                                                }
                                                else if (dataType == 2)
                                                {
                                                    DateTime dateValue = reader.GetDateTime(column);
                                                    cellText = dateValue.ToString();
                                                    // "12:00:00" is cut from a date's text when it
                                                    // appears after the first character, and the rest is
                                                    // trimmed.
                                                    if (Strings.InStr(cellText, "12:00:00") > 1)
                                                        cellText = Strings.Trim(Strings.Replace(cellText, "12:00:00", ""));
                                                }
                                                else if (dataType == 3)
                                                {
                                                    double doubleValue = reader.GetDouble(column);
                                                    cellText = doubleValue.ToString();
                                                }
                                                else if (dataType == 4)
                                                {
                                                    cellText = "";
                                                }
                                                else if (dataType == 5)
                                                {
                                                    bool boolValue = reader.GetBoolean(column);
                                                    cellText = boolValue.ToString();
                                                }
                                                else if (dataType == 6)
                                                {
                                                    byte byteValue = reader.GetByte(column);
                                                    cellText = byteValue.ToString();
                                                }
                                                else if (dataType == 7)
                                                {
                                                    Guid guidValue = reader.GetGuid(column);
                                                    cellText = guidValue.ToString();
                                                }
                                                else if (dataType == 8)
                                                {
                                                    TimeSpan timeValue = reader.GetTimeSpan(column);
                                                    cellText = timeValue.ToString();
                                                }
                                                else if (dataType == 9)
                                                {
                                                    decimal decimalValue = reader.GetDecimal(column);
                                                    cellText = decimalValue.ToString();
                                                }
                                            }
                                        }
                                    }
                                    catch (Exception valueError)
                                    {
                                        // Any error while reading a cell turns it into an empty
                                        // value.
                                        ProjectData.SetProjectError(valueError);
                                        cellText = "";
                                        ProjectData.ClearProjectError();
                                    }

                                    // With headers, the first row only supplies names. An empty
                                    // cell is named F plus its number, and a name repeating
                                    // another column's gets "_" and its own number, so a second
                                    // "Total" in column 4 becomes Total_4.
                                    if (row == 1 & GlobModl.allowHdr)
                                    {
                                        if (Operators.CompareString(cellText, "", false) == 0)
                                        {
                                            rFdNaMe[column] = "F" + Conversions.ToString(column + 1);
                                        }
                                        else
                                        {
                                            rFdNaMe[column] = RightFieldName(cellText);
                                            int lastCompare = (int)Math.Round(Conversions.ToDouble(sheetInfo[sheet, 3]) - 1d);
                                            int other = 0;
                                            while (other <= lastCompare)
                                            {
                                                if (other != column &
                                                    Operators.CompareString(rFdNaMe[other], rFdNaMe[column], false) == 0)
                                                {
                                                    rFdNaMe[column] = rFdNaMe[column] + "_" + Conversions.ToString(column + 1);
                                                    break;
                                                }

                                                other = other + 1;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Only non-empty cells are type-checked. An unset type
                                        // starts as Text; numeric types must convert to a long,
                                        // CURRENCY, DATETIME and TIME to a date, and YESNO to a
                                        // boolean. A value that fails demotes the column to Text
                                        // for the rest of the sheet.
                                        if (Operators.CompareString(cellText, "", false) != 0)
                                            try
                                            {
                                                if (Operators.CompareString(columnTypes[sheet - 1, column], "", false) == 0)
                                                    columnTypes[sheet - 1, column] = "Text";
                                                if (Operators.CompareString(columnTypes[sheet - 1, column], "BYTE", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "CHAR", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "GUID", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "INTEGER", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "LONG", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "LONGCHAR", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "NUMERIC", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "NUMBER", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "SHORT", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "SINGLE", false) == 0 |
                                                    Operators.CompareString(columnTypes[sheet - 1, column], "VARNUMERIC", false) == 0)
                                                    Conversions.ToLong(cellText);
                                                else if (Operators.CompareString(columnTypes[sheet - 1, column], "CURRENCY", false) ==
                                                         0 |
                                                         Operators.CompareString(columnTypes[sheet - 1, column], "DATETIME", false) == 0 |
                                                         Operators.CompareString(columnTypes[sheet - 1, column], "TIME", false) == 0)
                                                    Conversions.ToDate(cellText);
                                                else if (Operators.CompareString(columnTypes[sheet - 1, column], "YESNO", false) == 0)
                                                    Conversions.ToBoolean(cellText);
                                            }
                                            catch (Exception typeError)
                                            {
                                                ProjectData.SetProjectError(typeError);
                                                columnTypes[sheet - 1, column] = "Text";
                                                ProjectData.ClearProjectError();
                                            }

                                        // The longest value length per column is kept; an entry
                                        // that is still unset converts to 0.
                                        if (Strings.Len(cellText) > Conversions.ToInteger(rArFm[column]))
                                            rArFm[column] = Conversions.ToString(Strings.Len(cellText));
                                        // The value is wrapped in apostrophes. An empty value
                                        // becomes NULL; any other value marks the row as holding
                                        // data.
                                        cellText = "'" + cellText + "'";
                                        if (Operators.CompareString(cellText, "''", false) == 0)
                                            cellText = "NULL";
                                        else
                                            rMmO[row] = true;

                                        // Values are joined with the "$^´@%" marker and a trailing
                                        // ", ", the same layout the insert loop below takes apart.
                                        rArNaMe[row] = rArNaMe[row] + "$^´@%" + cellText + ", ";
                                    }

                                    column = column + 1;
                                }

                                // The command and reader are released before the next row's query.
                                command.Cancel();
                                reader.Close();
                                row = row + 1;
                            }
                        }

                        // Numeric types become Number, CURRENCY and SINGLE become Double with the
                        // longest length, YESNO becomes Bit, and any other type name is used
                        // verbatim. A column longer than 255 becomes Memo. An INTEGER column named
                        // ID of length 3 and a Text column named Note of length 300 give "create
                        // table [Sheet1] (ID Number, Note Memo)".
                        var xml = "create table [" + sheetInfo[sheet, 1] + "] (";
                        int lastColumn = (int)Math.Round(Conversions.ToDouble(sheetInfo[sheet, 3]) - 1d);
                        column = 0;
                        while (column <= lastColumn)
                        {
                            string fieldName = rFdNaMe[column];
                            // A column that had no values gets length 1.
                            rArFm[column] = Conversions.ToString(Interaction.IIf(Conversions.ToInteger(rArFm[column]) == 0, (object)"1",
                                rArFm[column]));
                            string fieldType;
                            if (Operators.CompareString(columnTypes[sheet - 1, column], "BYTE", false) == 0 |
                                Operators.CompareString(columnTypes[sheet - 1, column], "CHAR", false) == 0 |
                                Operators.CompareString(columnTypes[sheet - 1, column], "GUID", false) == 0 |
                                Operators.CompareString(columnTypes[sheet - 1, column], "INTEGER", false) == 0 |
                                Operators.CompareString(columnTypes[sheet - 1, column], "LONG", false) == 0 |
                                Operators.CompareString(columnTypes[sheet - 1, column], "NUMERIC", false) == 0 |
                                Operators.CompareString(columnTypes[sheet - 1, column], "NUMBER", false) == 0 |
                                Operators.CompareString(columnTypes[sheet - 1, column], "SHORT", false) == 0 |
                                Operators.CompareString(columnTypes[sheet - 1, column], "VARNUMERIC", false) == 0)
                                fieldType = "Number";
                            else if (Operators.CompareString(columnTypes[sheet - 1, column], "CURRENCY", false) == 0 |
                                     Operators.CompareString(columnTypes[sheet - 1, column], "SINGLE", false) == 0)
                                fieldType = "Double(" + Strings.Trim(rArFm[column]) + ")";
                            else if (Operators.CompareString(columnTypes[sheet - 1, column], "YESNO", false) == 0)
                                fieldType = "Bit";
                            else
                                fieldType = columnTypes[sheet - 1, column];
                            if (Conversions.ToInteger(rArFm[column]) > 255)
                                fieldType = "Memo";
                            xml = xml + fieldName + " " + fieldType + ", ";
                            column = column + 1;
                        }

                        // The trailing ", " is cut before the closing parenthesis is added.
                        xml = Strings.Mid(xml, 1, Strings.Len(xml) - 2) + ")";
                        try
                        {
                            var createCommand = new OleDbCommand(xml, dbSchema);
                            createCommand.ExecuteNonQuery();
                            createCommand.Cancel();
                        }
                        catch (OleDbException createError)
                        {
                            // If the provider rejects the definition, it is rebuilt once with
                            // "_Func" appended to each field name shorter than 57 characters, and
                            // bOleDbException is set; the table name stays the same. A second
                            // failure, or any other kind of error on the first attempt, closes
                            // both connections and returns false.
                            ProjectData.SetProjectError(createError);
                            try
                            {
                                GlobModl.bOleDbException = true;
                                xml = "create table [" + sheetInfo[sheet, 1] + "] (";
                                int lastRetryColumn = (int)Math.Round(Conversions.ToDouble(sheetInfo[sheet, 3]) - 1d);
                                column = 0;
                                while (column <= lastRetryColumn)
                                {
                                    string fieldName = Conversions.ToString(Operators.AddObject(rFdNaMe[column],
                                        Interaction.IIf(rFdNaMe[column].ToString().Length < 57, (object)"_Func", "")));
                                    rArFm[column] = Conversions.ToString(Interaction.IIf(Conversions.ToInteger(rArFm[column]) == 0, (object)"1",
                                        rArFm[column]));
                                    string fieldType;
                                    if (Operators.CompareString(columnTypes[sheet - 1, column], "BYTE", false) == 0 |
                                        Operators.CompareString(columnTypes[sheet - 1, column], "CHAR", false) == 0 |
                                        Operators.CompareString(columnTypes[sheet - 1, column], "GUID", false) == 0 |
                                        Operators.CompareString(columnTypes[sheet - 1, column], "INTEGER", false) == 0 |
                                        Operators.CompareString(columnTypes[sheet - 1, column], "LONG", false) == 0 |
                                        Operators.CompareString(columnTypes[sheet - 1, column], "NUMERIC", false) == 0 |
                                        Operators.CompareString(columnTypes[sheet - 1, column], "NUMBER", false) == 0 |
                                        Operators.CompareString(columnTypes[sheet - 1, column], "SHORT", false) == 0 |
                                        Operators.CompareString(columnTypes[sheet - 1, column], "VARNUMERIC", false) == 0)
                                        fieldType = "Number";
                                    else if (Operators.CompareString(columnTypes[sheet - 1, column], "CURRENCY", false) == 0 |
                                             Operators.CompareString(columnTypes[sheet - 1, column], "SINGLE", false) == 0)
                                        fieldType = "Double(" + Strings.Trim(rArFm[column]) + ")";
                                    else if (Operators.CompareString(columnTypes[sheet - 1, column], "YESNO", false) == 0)
                                        fieldType = "Bit";
                                    else
                                        fieldType = columnTypes[sheet - 1, column];
                                    if (Conversions.ToInteger(rArFm[column]) > 255)
                                        fieldType = "Memo";
                                    xml = xml + fieldName + " " + fieldType + ", ";
                                    column = column + 1;
                                }

                                xml = Strings.Mid(xml, 1, Strings.Len(xml) - 2) + ")";
                                var createCommand = new OleDbCommand(xml, dbSchema);
                                createCommand.ExecuteNonQuery();
                                createCommand.Cancel();
                            }
                            catch (Exception retryError)
                            {
                                ProjectData.SetProjectError(retryError);
                                dbWorkbook.Close();
                                dbSchema.Close();
                                Xls2Mdb = false;
                                ProjectData.ClearProjectError();
                                return Xls2Mdb;
                            }

                            ProjectData.ClearProjectError();
                        }
                        catch (Exception createFailure)
                        {
                            ProjectData.SetProjectError(createFailure);
                            dbWorkbook.Close();
                            dbSchema.Close();
                            Xls2Mdb = false;
                            ProjectData.ClearProjectError();
                            return Xls2Mdb;
                        }

                        if (Conversions.ToDouble(sheetInfo[sheet, 2]) != 0)
                        {
                            // If the last row holds no data, the row count moves back to the last
                            // row that does, so trailing empty rows are not inserted. With 10 rows
                            // of which only rows 1 to 7 have data, 7 remain. If no row holds data,
                            // the count is left unchanged.
                            if (rMmO[Conversions.ToInteger(sheetInfo[sheet, 2])] == false)
                            {
                                row = Conversions.ToInteger(sheetInfo[sheet, 2]);
                                while (row >= 1)
                                {
                                    if (rMmO[row])
                                    {
                                        sheetInfo[sheet, 2] = Conversions.ToString(row);
                                        break;
                                    }

                                    row = row - 1;
                                }
                            }

                            // Inserts start at row 2 when row 1 held the headers.
                            int firstInsertRow = Conversions.ToInteger(Interaction.IIf(GlobModl.allowHdr, (object)2, (object)1));
                            int lastInsertRow = Conversions.ToInteger(sheetInfo[sheet, 2]);
                            row = firstInsertRow;
                            while (row <= lastInsertRow)
                            {
                                xml = "insert into [" + sheetInfo[sheet, 1] + "] values (";
                                int lastValue = Conversions.ToInteger(sheetInfo[sheet, 3]);
                                column = 1;
                                while (column <= lastValue)
                                {
                                    // Values are peeled from the front of the row string,
                                    // searching for the next marker from position 5, past the
                                    // current one. The text between, with its trailing ", ", is
                                    // appended, and the row string then starts at the next marker.
                                    // At most the sheet's column count of values is taken.
                                    int start = Strings.InStr(rArNaMe[row], "$^´@%");
                                    if (start == 0)
                                        break;
                                    int next = Strings.InStr(5, rArNaMe[row], "$^´@%");
                                    if (next == 0)
                                        next = Strings.Len(rArNaMe[row]) + 1;
                                    cellText = Strings.Mid(rArNaMe[row], start + 5, next - start - 5);
                                    rArNaMe[row] = Strings.Mid(rArNaMe[row], next);
                                    xml = xml + cellText;
                                    column = column + 1;
                                }

                                // The final ", " is replaced by the closing parenthesis. A failed
                                // insert closes both connections and returns false without a
                                // message.
                                xml = Strings.Mid(xml, 1, Strings.Len(xml) - 2) + ")";
                                try
                                {
                                    var insertCommand = new OleDbCommand(xml, dbSchema);
                                    insertCommand.ExecuteNonQuery();
                                    insertCommand.Cancel();
                                }
                                catch (Exception insertError)
                                {
                                    ProjectData.SetProjectError(insertError);
                                    dbWorkbook.Close();
                                    dbSchema.Close();
                                    Xls2Mdb = false;
                                    ProjectData.ClearProjectError();
                                    return Xls2Mdb;
                                }

                                row = row + 1;
                            }
                        }

                        sheet = sheet + 1;
                    }

                    // Both connections are closed after the last sheet. An error not handled
                    // earlier also closes them and returns false.
                    dbWorkbook.Close();
                    dbSchema.Close();
                }
                catch (Exception writeError)
                {
                    ProjectData.SetProjectError(writeError);
                    dbWorkbook.Close();
                    dbSchema.Close();
                    Xls2Mdb = false;
                    ProjectData.ClearProjectError();
                    return Xls2Mdb;
                }

                Xls2Mdb = true;
                return Xls2Mdb;
            }
        }

    }
}
