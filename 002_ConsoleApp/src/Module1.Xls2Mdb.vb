Option Strict Off
Option Explicit On
Imports System.IO
Partial Module Module1

    ''' <summary>
    ''' Converts every worksheet of the source workbook into a table of a scratch Jet database at
    ''' AppPath &amp; "TEMP_XLS.mdb", in two passes. The first pass records each sheet's row count,
    ''' column count and column .NET types. The second reads each sheet one row at a time, derives
    ''' column names, types and widths, then creates the table and inserts the rows. It returns True
    ''' on success, or at once when bXls2Mdb shows an earlier call finished. On failure it returns
    ''' False, with the message appended to ErrStr and Returned set to 4 or 10.
    ''' </summary>
    Function Xls2Mdb() As Boolean

        Dim ArrayCompare() As Boolean
        Dim i As Integer
        Dim j, K As Integer
        Dim ArrayFields(0) As String
        Dim ArrayFieldSize(0) As String
        Dim ArrayFieldName(0) As String
        ' Rows 1 to N describe sheet N: column 1 is the table name used in the database, 2 the row
        ' count, 3 the column count (at most 254), and 4 the sheet name with "$" appended for use
        ' in a Jet query. Row 0 is not used.
        Dim ArraySheetDef(0, 0) As String
        ' Indexed by sheet from 0 (sheet P is at P - 1) and by column from 0 to 253. Each entry
        ' starts as the reader's .NET type name without "System." and becomes "Text" when a cell
        ' fails to convert.
        Dim ArrayDataDef(0, 0) As String
        Dim cmd As OleDb.OleDbCommand
        Dim dcmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim ccnDEST As OleDb.OleDbConnection
        Dim ccnSRC As OleDb.OleDbConnection
        Dim strDEST As String
        Dim adp As OleDb.OleDbDataAdapter
        Dim P, I1, I2 As Integer
        Dim strUpSQL, strFldName, strFldType As String
        Dim dc As DataColumn
        Dim dro As DataRow
        Dim ds As DataTable
        Dim N As Integer
        Dim df As DataTable
        Dim strSource As String
        Dim TableName As String
        Dim strFieldValue As String
        Dim O As String
        Dim Src As String

        Src = Parameters.SourceFileName
        ReDim ArrayCompare(0)
        ' This flag is set to True only at the end of a full run, so later calls skip the whole
        ' conversion.
        If bXls2Mdb Then
            Return True
        End If
        Dim TmpFileIN As Integer
        Dim bSpaces As Boolean, strXLStemp As String
        Try
            bSpaces = False
            ' SheetsList returns the number of names it leaves in arrSheetsList, which is read
            ' here from index 0 to SheetsCount - 1.
            SheetsCount = SheetsList()
            For i = 0 To SheetsCount - 1
                ' The copy below is made only for XLS sources in which at least one sheet name
                ' contains a space.
                If Not bSpaces Then bSpaces = (InStr(arrSheetsList(i), " ") > 0) And Parameters.SourceTypeName = "XLS"
            Next
            ' The whole workbook is read as one string of the file's length, and each spaced sheet
            ' name is replaced by the same name with underscores. The result is written to
            ' temp.xls, which becomes the source. Each replacement has the same length as the name
            ' it replaces, so the file keeps its size. arrSheetsList is changed too, so later
            ' queries use names that exist in the copy.
            If bSpaces Then
                Src = AppPath & "temp.xls"
                strXLStemp = New String(" ", FileLen(Parameters.SourceFileName))
                TmpFileIN = FreeFile()
                FileOpen(TmpFileIN, Parameters.SourceFileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                FileGet(TmpFileIN, strXLStemp)
                FileClose(TmpFileIN)
                For i = 0 To SheetsCount - 1
                    If InStr(arrSheetsList(i), " ") > 0 Then
                        strXLStemp = Replace(strXLStemp, arrSheetsList(i), Replace(arrSheetsList(i), " ", "_"))
                    End If
                    arrSheetsList(i) = Replace(arrSheetsList(i), " ", "_")
                Next
                ' Deleting an earlier temp.xls fails when none exists; that error is ignored and
                ' the file is then opened for writing.
                Try
                    Kill(Src)
                Catch ex As Exception

                End Try
                TmpFileIN = FreeFile()
                FileOpen(TmpFileIN, Src, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                FilePut(TmpFileIN, strXLStemp)
                FileClose(TmpFileIN)

            End If
            N = SheetsCount
            ReDim ArraySheetDef(N, 4)
            ReDim ArrayDataDef(N, 254)
            ' Example: a sheet "Q1 Sales & Costs" gets the table name "Q1_Sales_And_Costs". Its
            ' query name keeps the & and gains "$", with underscores in place of spaces when the
            ' copy above was made.
            For i = 1 To SheetsCount
                ArraySheetDef(i, 1) = Replace(Replace(Replace(Replace( _
                    Replace(Replace(Replace(Replace( _
                    arrSheetsList(i - 1) _
                    , "$", "") _
                    , "?", "") _
                    , "#", "") _
                    , "'", "") _
                    , "-", "_") _
                    , " ", "_") _
                    , ".", "_") _
                    , "&", "And")
                ArraySheetDef(i, 4) = arrSheetsList(i - 1) & "$"
            Next
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr &= vbLf & ex.Message
            ' A failure while listing sheets or copying the workbook ends the run with Returned =
            ' 4.
            Returned = 4
            Return False
        End Try


        '>>>>> Checking od Access XML Converter database library <<<<<
        Dim fx As FileInfo
        Dim fd As FileInfo
        Try
            ' Any earlier scratch database is removed before a fresh one is made; a failed delete
            ' is ignored because the copy below overwrites the file.
            fx = New FileInfo(AppPath & "TEMP_XLS.mdb")
            If fx.Exists Then
                Try
                    Kill(AppPath & "TEMP_XLS.mdb")
                Catch ex As Exception

                End Try
            End If
            ' AccessXML.dll is copied over TEMP_XLS.mdb, and that copy is later opened as the
            ' destination database, so the library file serves as the empty database it starts
            ' from. Without it the function fails with Returned = 4.
            fd = New FileInfo(AppPath & "AccessXML.dll")
            If Not fd.Exists Then
                Console.WriteLine("The 'AccessXML.dll' library does not exist!")
                ErrStr &= vbLf & "The 'AccessXML.dll' library does not exist!"
                Returned = 4
                Return False
            End If
            fd.CopyTo(AppPath & "TEMP_XLS.mdb", True)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr &= vbLf & ex.Message
            Returned = 4
            Return False
        End Try

        ' hdr=no makes Jet return the first worksheet row as data, so the header row can be
        ' handled below according to allowHdr.
        strSource = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "Data Source=" & Src & ";" & _
            "Extended Properties=""Excel 8.0;hdr=no"""

        ccnSRC = New OleDb.OleDbConnection(strSource)
        ccnSRC.Open()
        ds = ccnSRC.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        Try
            ' First pass: for each sheet, a DataSet is filled only to count its rows, then a
            ' reader on the same query supplies its column schema.
            For K = 0 To N - 1
                adp = New OleDb.OleDbDataAdapter

                TableName = ArraySheetDef(K + 1, 4)
                cmd = New OleDb.OleDbCommand("SELECT * FROM [" & TableName & "]", ccnSRC)
                cmd.CommandType = CommandType.Text
                adp.TableMappings.Add("Table", TableName)
                adp.SelectCommand = cmd
                Dim d As Object
                d = New DataSet(TableName)
                adp.Fill(d)
                ArraySheetDef(K + 1, 2) = d.Tables(TableName).Rows.Count
                cmd.Cancel()
                cmd = New OleDb.OleDbCommand("SELECT * FROM [" & TableName & "]", ccnSRC)

                dr = cmd.ExecuteReader()
                df = dr.GetSchemaTable()
                ' The column count is capped at 254 because ArrayDataDef holds columns 0 to 253
                ' per sheet.
                ArraySheetDef(K + 1, 3) = IIf(df.Rows.Count > 254, 254, df.Rows.Count)
                j = 0
                ' Only the columns kept above (at most 254) get a type, so j stays within ArrayDataDef.
                For Each dro In df.Rows
                    For Each dc In df.Columns
                        If dc.ColumnName = "DataType" And j < ArraySheetDef(K + 1, 3) Then
                            ' Each schema row describes one column. Its DataType value is a .NET
                            ' type name such as "System.Double", and Mid from the eighth character
                            ' drops "System." to store "Double".
                            ArrayDataDef(K, j) = Mid(dro(dc).ToString, 8)
                        End If
                    Next dc
                    j += 1
                Next dro
                adp.Dispose()
                cmd.Cancel()
                dr.Close()
            Next
            ccnSRC.Close()
        Catch ex As Exception
            ' An error about too many fields gets an explanation asking the user to delete empty
            ' trailing columns; any other error is reported as a source file error. Both end with
            ' Returned = 10.
            If InStr(UCase(ex.Message), "TOO MANY FIELDS") > 0 Then
                Console.WriteLine(UCase(ex.Message) & vbLf & _
                                  "You have defined too many columns in your Excel Source " & _
                    Replace(SheetName, "$", "") & " file." & vbLf & _
                    "Please open that file in MS Excel and eliminate unnecessary OR EMPTY fields. " & _
                    "XML Converter can open data source with maximum 256 columns only. Probably your Excel file contents empty tail columns. Just select them and delete." _
                    & vbLf & "Excel Source file Error")
                ErrStr = ErrStr & vbLf & ex.Message & vbLf & _
                    "You have defined too many columns in your Excel Source " & _
                    Replace(SheetName, "$", "") & " file." & vbLf & _
                    "Please open that file in MS Excel and eliminate unnecessary OR EMPTY fields. " & _
                    "XML Converter can open data source with maximum 256 columns only. Probably your Excel file contents empty tail columns. Just select them and delete."
            Else
                Console.WriteLine(ex.Message & vbLf & "Excel Source file Error")
                ErrStr = ErrStr & vbLf & ex.Message & vbLf & "Excel Source file Error"
            End If
            adp.Dispose()
            cmd.Cancel()
            ' dr can be Nothing when the failure comes before the first reader opened.
            If dr IsNot Nothing Then dr.Close()
            ccnSRC.Close()
            Returned = 10
            Return False
        End Try

        strDEST = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "Data Source=" & AppPath & "TEMP_XLS.mdb"

        ccnDEST = New OleDb.OleDbConnection(strDEST)
        ' Second pass on fresh connections: every row of a sheet is read and buffered as text
        ' before its table is created, because column widths and types are known only after all
        ' rows are seen.
        ccnSRC = New OleDb.OleDbConnection(strSource)
        Try
            ccnSRC.Open()
            ccnDEST.Open()
            For P = 1 To N
                ' The arrays are sized per sheet: ArrayFields and ArrayCompare by row number
                ' starting at 1, and ArrayFieldSize and ArrayFieldName by column from 0.
                ' ArrayFieldSize entries start as Nothing, which CInt reads as 0.
                ReDim ArrayFields(ArraySheetDef(P, 2))
                ReDim ArrayFieldSize(ArraySheetDef(P, 3))
                ReDim ArrayFieldName(ArraySheetDef(P, 3))
                ReDim ArrayCompare(ArraySheetDef(P, 2))
                ' A sheet with no rows skips reading and goes straight to creating its table.
                If ArraySheetDef(P, 2) = 0 Then GoTo CreateTable
                ' Without a header row, columns are named F1, F2 and so on; with one, the names
                ' come from row 1 below.
                If Not allowHdr Then
                    For j = 0 To ArraySheetDef(P, 3) - 1
                        ArrayFieldName(j) = "F" & j + 1
                    Next
                End If
                For i = 1 To ArraySheetDef(P, 2)
                    TableName = ArraySheetDef(P, 4)
                    Try
                        ' The range runs from column A to ColumnName(256) on row i only, so each
                        ' query returns a single worksheet row.
                        cmd = New OleDb.OleDbCommand("SELECT * FROM [" & TableName & "A" & i & ":" & ColumnName(256) & i & "]", ccnSRC)
                        dr = cmd.ExecuteReader()
                        ArrayFields(i) = ""
                        ArrayCompare(i) = False
                        dr.Read()
                    Catch ex As Exception
                        ccnSRC.Close()
                        ccnDEST.Close()
                        Console.WriteLine(ex.Message)
                        ErrStr = ErrStr & vbLf & ex.Message
                        Returned = 10
                        Return False
                    End Try
                    For j = 0 To ArraySheetDef(P, 3) - 1
                        Try
                            ' When a row returns fewer columns than the sheet's count, the missing
                            ' columns get empty values.
                            If dr.FieldCount < j + 1 Then
                                strFieldValue = ""
                                GoTo SkipFieldValue
                            End If
                            If dr.IsDBNull(j) Then
                                strFieldValue = ""
                            Else
                                ' XlsColDataType turns the column's type name (after its first
                                ' seven characters) into the code chosen below. Code 4 gives an
                                ' empty value, and any read or conversion error also gives an
                                ' empty value instead of stopping the run.
                                K = XlsColDataType(Mid(dr.GetDataTypeName(j), 8))
                                If K < 2 Then
                                    strFieldValue = dr.GetValue(j)
                                    ' Three characters are replaced by a plain apostrophe or a
                                    ' hyphen. Then each apostrophe gets a Chr(29) mark before it,
                                    ' and each double quote becomes Chr(28) followed by an
                                    ' apostrophe. This order leaves the apostrophes made from
                                    ' quotes unmarked. It also ensures no raw double quote remains
                                    ' to end the quoted literal built later.
                                    strFieldValue = Replace(Replace(Replace(strFieldValue, Chr(146), "'"), Chr(180), "'"), Chr(150), "-")
                                    strFieldValue = Replace(strFieldValue, "'", Chr(29) & "'")
                                    strFieldValue = Replace(strFieldValue, """", Chr(28) & "'")
                                ElseIf K = 2 Then
                                    strFieldValue = dr.GetDateTime(j).ToString
                                    ' A date value whose text ends in the midnight time keeps only
                                    ' the text before it. The match must start after the first
                                    ' character, so text that begins with that time is left
                                    ' unchanged.
                                    If InStr(strFieldValue, "12:00:00 AM") > 1 Then
                                        strFieldValue = Trim(Replace(strFieldValue, "12:00:00 AM", ""))
                                    End If
                                ElseIf K = 3 Then
                                    strFieldValue = dr.GetDouble(j).ToString
                                ElseIf K = 4 Then
                                    strFieldValue = ""
                                ElseIf K = 5 Then
                                    strFieldValue = dr.GetBoolean(j).ToString
                                ElseIf K = 6 Then
                                    strFieldValue = dr.GetByte(j).ToString
                                ElseIf K = 7 Then
                                    strFieldValue = dr.GetGuid(j).ToString
                                ElseIf K = 8 Then
                                    strFieldValue = dr.GetTimeSpan(j).ToString
                                ElseIf K = 9 Then
                                    strFieldValue = dr.GetDecimal(j).ToString
                                End If
                            End If
                        Catch ex As Exception
                            strFieldValue = ""
                        End Try
SkipFieldValue:
                        ' With allowHdr, row 1 supplies the column names and is not stored as
                        ' data. An empty header cell gives the default name F plus its column
                        ' number.
                        If i = 1 And allowHdr Then
                            If strFieldValue = "" Then
                                ArrayFieldName(j) = "F" & j + 1
                            Else
                                ' RightFieldName turns the header text into a column name. If
                                ' another column already has that name, this one gets "_F" and its
                                ' column number. Example: headers "Name" in columns 1 and 3 give
                                ' "Name" and "Name_F3".
                                ArrayFieldName(j) = RightFieldName(strFieldValue.ToString)
                                For K = 0 To ArraySheetDef(P, 3) - 1
                                    If Not K = j And ArrayFieldName(K) = ArrayFieldName(j) Then
                                        ArrayFieldName(j) &= "_F" & j + 1
                                        Exit For
                                    End If
                                Next
                            End If
                        Else

                            If strFieldValue <> "" Then
                                Try
                                    ' Each non-empty cell tests the column's type: numeric type
                                    ' names must pass CLng, date and time names CDate, and Boolean
                                    ' CBool. O only holds the test result. A failed conversion
                                    ' makes the column Text for the rest of the sheet, so one cell
                                    ' that does not fit turns the whole column to text. A column
                                    ' with no type yet starts as Text.
                                    If ArrayDataDef(P - 1, j) = "" Then
                                        ArrayDataDef(P - 1, j) = "Text"
                                    End If
                                    If ArrayDataDef(P - 1, j) = "Integer" Then GoTo Integer8
                                    If ArrayDataDef(P - 1, j) = "Long" Then GoTo Integer8
                                    If ArrayDataDef(P - 1, j) = "Currency" Then GoTo Integer8
                                    If ArrayDataDef(P - 1, j) = "Decimal" Then GoTo Integer8
                                    If ArrayDataDef(P - 1, j) = "Double" Then GoTo Integer8
                                    If ArrayDataDef(P - 1, j) = "Float" Then GoTo Integer8
                                    If ArrayDataDef(P - 1, j) = "Numeric" Then GoTo Integer8
                                    If ArrayDataDef(P - 1, j) = "BigInt" Then GoTo Integer8
                                    If ArrayDataDef(P - 1, j) = "Single" Then GoTo Integer8
                                    If ArrayDataDef(P - 1, j) = "Int32" Then GoTo Integer8
                                    GoTo NotInteger8
Integer8:
                                    O = CLng(strFieldValue)
                                    GoTo Integer8Skip
NotInteger8:
                                    If ArrayDataDef(P - 1, j) = "Date" Then GoTo DateTypeSet
                                    If ArrayDataDef(P - 1, j) = "Time" Then GoTo DateTypeSet
                                    If ArrayDataDef(P - 1, j) = "DateTime" Then GoTo DateTypeSet
                                    GoTo NotDateTypeSet
DateTypeSet:
                                    O = CDate(strFieldValue)
                                    GoTo Integer8Skip
NotDateTypeSet:
                                    If ArrayDataDef(P - 1, j) = "Boolean" Then
                                        O = CBool(strFieldValue)
                                        GoTo Integer8Skip
                                    End If
                                    O = strFieldValue.ToString
Integer8Skip:
                                Catch ex As Exception
                                    ArrayDataDef(P - 1, j) = "Text"
                                End Try
                            End If
                            ' The longest value seen in the data rows sets the column width;
                            ' header text is not counted.
                            If Len(strFieldValue) > CInt(ArrayFieldSize(j)) Then
                                ArrayFieldSize(j) = Len(strFieldValue)
                            End If
                            ' Each value becomes a double-quoted literal followed by ", ". An
                            ' empty value becomes Null instead, and a non-empty one marks the row
                            ' in ArrayCompare as having content.
                            strFieldValue = """" & strFieldValue & """, "
                            If strFieldValue = """"", " Then
                                strFieldValue = "Null, "
                            Else
                                ArrayCompare(i) = True
                            End If
                            ' Values are joined with the five-character separator "$^´@%", so the
                            ' insert step can split them back per column.
                            ArrayFields(i) &= "$^´@%" & strFieldValue
                        End If
                    Next
                    cmd.Cancel()
                    dr.Close()
                Next
CreateTable:
                ' Numeric type names become Double, Text or String become Text with the longest
                ' length seen, Boolean becomes Text(5), which fits "False", and any other name
                ' such as DateTime is used as it is. A width over 255 gives Memo, and a width of 0
                ' is raised to 1. Example: a String column whose longest value has 12 characters
                ' gives Text(12); one with 300 gives Memo.
                strUpSQL = "Create table " & ArraySheetDef(P, 1) & " ("
                For j = 0 To ArraySheetDef(P, 3) - 1
                    strFldName = ArrayFieldName(j)
                    ArrayFieldSize(j) = IIf(CInt(ArrayFieldSize(j)) = 0, "1", ArrayFieldSize(j))
                    If ArrayDataDef(P - 1, j) = "Integer" Or ArrayDataDef(P - 1, j) = "Long" Or ArrayDataDef(P - 1, j) = "Currency" _
                    Or ArrayDataDef(P - 1, j) = "Decimal" Or ArrayDataDef(P - 1, j) = "Double" Or ArrayDataDef(P - 1, j) = "Float" _
                    Or ArrayDataDef(P - 1, j) = "Numeric" Or ArrayDataDef(P - 1, j) = "BigInt" Or ArrayDataDef(P - 1, j) = "Single" Or ArrayDataDef(P - 1, j) = "Int32" Then
                        strFldType = "Double"
                    ElseIf ArrayDataDef(P - 1, j) = "Text" Or ArrayDataDef(P - 1, j) = "String" Then
                        strFldType = "Text(" & Trim(ArrayFieldSize(j)) & ")"
                    ElseIf ArrayDataDef(P - 1, j) = "Boolean" Then
                        strFldType = "Text(5)"
                    Else
                        strFldType = ArrayDataDef(P - 1, j)
                    End If
                    If CInt(ArrayFieldSize(j)) > 255 Then
                        strFldType = "Memo"
                    End If
                    strUpSQL &= strFldName & " " & strFldType & ", "
                Next
                ' Mid drops the ", " left after the last column before the closing parenthesis is
                ' added.
                strUpSQL = Mid(strUpSQL, 1, Len(strUpSQL) - 2) & ")"
                Try
                    dcmd = New OleDb.OleDbCommand(strUpSQL, ccnDEST)
                    dcmd.ExecuteNonQuery()
                    dcmd.Cancel()
                Catch ex As OleDb.OleDbException
                    Try
                        bNeedRevised = True
                        strUpSQL = "Create table " & ArraySheetDef(P, 1) & " ("
                        For j = 0 To ArraySheetDef(P, 3) - 1
                            strFldName = ArrayFieldName(j) + _
                                IIf(ArrayFieldName(j).ToString.Length < 57, "_fielD_", "")
                            ArrayFieldSize(j) = IIf(CInt(ArrayFieldSize(j)) = 0, "1", ArrayFieldSize(j))
                            If ArrayDataDef(P - 1, j) = "Integer" Or ArrayDataDef(P - 1, j) = "Long" Or ArrayDataDef(P - 1, j) = "Currency" _
                            Or ArrayDataDef(P - 1, j) = "Decimal" Or ArrayDataDef(P - 1, j) = "Double" Or ArrayDataDef(P - 1, j) = "Float" _
                            Or ArrayDataDef(P - 1, j) = "Numeric" Or ArrayDataDef(P - 1, j) = "BigInt" Or ArrayDataDef(P - 1, j) = "Single" Or ArrayDataDef(P - 1, j) = "Int32" Then
                                strFldType = "Double"
                            ElseIf ArrayDataDef(P - 1, j) = "Text" Or ArrayDataDef(P - 1, j) = "String" Then
                                strFldType = "Text(" & Trim(ArrayFieldSize(j)) & ")"
                            ElseIf ArrayDataDef(P - 1, j) = "Boolean" Then
                                strFldType = "Text(5)"
                            Else
                                strFldType = ArrayDataDef(P - 1, j)
                            End If
                            If CInt(ArrayFieldSize(j)) > 255 Then
                                strFldType = "Memo"
                            End If
                            strUpSQL = strUpSQL & strFldName & " " & strFldType & ", "
                        Next
                        strUpSQL = Mid(strUpSQL, 1, Len(strUpSQL) - 2) & ")"
                        dcmd = New OleDb.OleDbCommand(strUpSQL, ccnDEST)
                        dcmd.ExecuteNonQuery()
                        dcmd.Cancel()
                    Catch ex2 As Exception
                        ccnSRC.Close()
                        ccnDEST.Close()
                        Console.WriteLine(ex.Message)
                        ErrStr = ErrStr & vbLf & ex2.Message
                        Returned = 10
                        Return False
                    End Try
                Catch ex As Exception
                    ccnSRC.Close()
                    ccnDEST.Close()
                    Console.WriteLine(ex.Message)
                    ErrStr = ErrStr & vbLf & ex.Message
                    Returned = 10
                    Return False
                End Try
                ' Trailing rows whose values are all empty are dropped by cutting the row count to
                ' the last row with content. Example: with 10 rows where rows 8 to 10 are empty,
                ' only rows 1 to 7 are inserted. If no row has content, the count stays as it was.
                If ArraySheetDef(P, 2) = 0 Then GoTo NextSheet
                If Not ArrayCompare(ArraySheetDef(P, 2)) Then
                    For K = ArraySheetDef(P, 2) To 1 Step -1
                        If ArrayCompare(K) Then
                            ArraySheetDef(P, 2) = K
                            Exit For
                        End If
                    Next
                End If

                ' With allowHdr, row 1 held the names and its ArrayFields entry stayed empty, so
                ' inserting starts at row 2.
                For i = IIf(allowHdr, 2, 1) To ArraySheetDef(P, 2)
                    strUpSQL = "Insert into " & ArraySheetDef(P, 1) & " values ("
                    For j = 1 To ArraySheetDef(P, 3)
                        ' Each pass takes the text between the first separator and the next one,
                        ' then cuts the row string to start at that next separator. Example: for
                        ' $^´@%"a", $^´@%Null, the separators are found at 1 and 11. The five
                        ' characters from position 6 are taken, and the rest starting with the
                        ' second separator is kept for the next pass.
                        I1 = InStr(ArrayFields(i), "$^´@%")
                        If I1 = 0 Then Exit For
                        ' The search starts at position 5, the last character of the leading
                        ' separator, so it finds the next separator. When none is left, the value
                        ' runs to the end of the string.
                        I2 = InStr(5, ArrayFields(i), "$^´@%")
                        If I2 = 0 Then I2 = Len(ArrayFields(i)) + 1
                        strFieldValue = Mid(ArrayFields(i), I1 + 5, I2 - I1 - 5)
                        ArrayFields(i) = Mid(ArrayFields(i), I2)
                        strUpSQL &= strFieldValue
                    Next
                    ' Each value already ends with ", ", so only the last one is trimmed before
                    ' the closing parenthesis.
                    strUpSQL = Mid(strUpSQL, 1, Len(strUpSQL) - 2) & ")"
                    Try
                        dcmd = New OleDb.OleDbCommand(strUpSQL, ccnDEST)
                        dcmd.ExecuteNonQuery()
                        dcmd.Cancel()
                    Catch ex As Exception
                        ccnSRC.Close()
                        ccnDEST.Close()
                        Console.WriteLine(ex.Message)
                        ErrStr = ErrStr & vbLf & ex.Message
                        Returned = 10
                        Return False
                    End Try
                Next
NextSheet:
            Next
            ccnSRC.Close()
            ccnDEST.Close()
        Catch ex As Exception
            ccnSRC.Close()
            ccnDEST.Close()
            Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & ex.Message
            Returned = 4
            Return False
        End Try
        ' Marks the conversion as done, so later calls return True without repeating it.
        bXls2Mdb = True
        Return True
    End Function

End Module
