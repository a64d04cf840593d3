' Builds the column-description fragment that is appended to DTDString for one source sheet, plus
' the opening and closing tag text for the database, table, record and field levels. BuildTableDtd
' reads the sheet's schema through SourceConnectionString. When Parameters.SetTransX is "YES", it
' also keeps per-file, per-sheet column settings in a Jet database at Parameters.TableSettings: it
' creates that store on first use, stages rows in TempSet, then reads Sets back to emit lookup-key
' and columns markup. Otherwise it emits one column element per schema row. Failures are printed,
' appended to ErrStr, and set Returned to 11. BuildTagOpen and BuildTagClose take the configured
' tag text from Parameters and add the current file, table or column name, or a position number,
' where that text asks for it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Xml
Imports System.IO

Partial Module Module1


    ''' <summary>
    ''' The schema is read from SheetName and SourceConnectionString. When the settings branch runs,
    ''' it also uses Parameters.SourceFileName, strPath, AppPath and ExportMode. The result is
    ''' appended to DTDString only if every step succeeds.
    ''' </summary>
    Private Sub BuildTableDtd(ByVal tableName As String)

        Dim TableInfo As DataTable
        Dim row As DataRow
        Dim col As DataColumn
        Dim tstr As String
        Dim nm As String
        Dim cnt As Boolean
        Dim DataTypeCX As String
        Dim tstr3 As String
        Try

            ' This is a Jet 4.0 connection to the settings file. It is opened only when SetTransX
            ' is "YES", and later closed and reopened before Sets is read back.
            Dim Database3 As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Parameters.TableSettings
            Dim con3 As New OleDbConnection(Database3)


            'Check that the Sets table exists
            Dim strSelect As String = "Select * from Sets"
            If Parameters.SetTransX = "YES" Then

                Dim fl As New System.IO.FileInfo(Parameters.TableSettings)
                ' A missing settings file is replaced by a copy of AccessXML.dll from AppPath. If
                ' that is missing too, the method returns without touching DTDString, ErrStr or
                ' Returned.
                If Not fl.Exists Then
                    Dim fl1 As New System.IO.FileInfo(AppPath + "AccessXML.dll")
                    If Not fl1.Exists Then
                        Console.WriteLine("The 'AccessXML.dll' library does not exist!")
                        Exit Sub
                    End If
                    fl1.CopyTo(Parameters.TableSettings, True)
                End If

                Dim command3QQ As OleDbCommand

                con3.Open()

                ' The select is only a probe. Any failure is treated as "Sets is absent", and
                ' Sets, DataTypes and Virtual are then created. If DataTypes or Virtual already
                ' exists, its create statement throws out of this handler into the outer one,
                ' which reports Error 11.
                Try
                    command3QQ = New OleDbCommand(strSelect, con3)
                    command3QQ.ExecuteNonQuery()
                    command3QQ.Cancel()
                Catch e As Exception
                    'This exception will happen if the 'Sets' table does not exist or has a different format
                    'Create query table Sets
                    Dim strCreate As String = "Create table Sets (fileName text, tableName text, ColumnName text, Type text, Constant text, Virtual text, Translate_ text, LookUpKey double, Query memo)"
                    command3QQ = New OleDbCommand(strCreate, con3)
                    command3QQ.ExecuteNonQuery()

                    ' DataTypes is filled with number, string and date, and Virtual with an empty
                    ' value, Yes and No. These tables are built only inside the probe's handler,
                    ' so an existing Sets table leaves them as they are.
                    strCreate = "Create table DataTypes (Type text)"
                    command3QQ = New OleDbCommand(strCreate, con3)
                    command3QQ.ExecuteNonQuery()

                    strCreate = "Insert into DataTypes values ('number')"
                    command3QQ = New OleDbCommand(strCreate, con3)
                    command3QQ.ExecuteNonQuery()

                    strCreate = "Insert into DataTypes values ('string')"
                    command3QQ = New OleDbCommand(strCreate, con3)
                    command3QQ.ExecuteNonQuery()

                    strCreate = "Insert into DataTypes values ('date')"
                    command3QQ = New OleDbCommand(strCreate, con3)
                    command3QQ.ExecuteNonQuery()

                    strCreate = "Create table Virtual (Virtual text)"
                    command3QQ = New OleDbCommand(strCreate, con3)
                    command3QQ.ExecuteNonQuery()

                    strCreate = "Insert into Virtual values ('')"
                    command3QQ = New OleDbCommand(strCreate, con3)
                    command3QQ.ExecuteNonQuery()

                    strCreate = "Insert into Virtual values ('Yes')"
                    command3QQ = New OleDbCommand(strCreate, con3)
                    command3QQ.ExecuteNonQuery()

                    strCreate = "Insert into Virtual values ('No')"
                    command3QQ = New OleDbCommand(strCreate, con3)
                    command3QQ.ExecuteNonQuery()
                    command3QQ.Cancel()

                End Try

            End If

            ' The full select is run only to get its schema table. Each schema row describes one
            ' sheet column, and the reader stays open until the end of the method.
            Dim SQLConStr As String
            SQLConStr = "SELECT * FROM [" + SheetName + "]"


            Dim CONSRCQ As New OleDbConnection(SourceConnectionString)
            Dim COMSRCQ As New OleDbCommand(SQLConStr, CONSRCQ)
            cnt = True
            CONSRCQ.Open()
            Dim rows As OleDbDataReader = COMSRCQ.ExecuteReader()
            TableInfo = rows.GetSchemaTable()
            If Parameters.SetTransX = "YES" Then
                Dim CommandSQL As OleDbCommand

                Try

                    ' The dataset is the DataAdapter's DataSet property.
                    Dim myDataSet As DataSet = New DataSet()


                    ' The DataAdapter's data table
                    Dim myDataAdapter As New OleDbDataAdapter

                    ' The sheet name is forced to end in "$" and wrapped in double quotes. For
                    ' example, Data becomes "Data$" (with the quotes), which is the tableName
                    ' value that Sets rows are matched on.
                    nm = SheetName & IIf(SheetName(SheetName.Length - 1) = "$", "", "$")
                    nm = Chr(34) & nm & Chr(34)
                    With myDataAdapter
                        .TableMappings.Add("Table", "Sets")
                        strSelect = "Select * from Sets where fileName=? and tableName=?"
                        CommandSQL = New OleDbCommand(strSelect, con3)
                        CommandSQL.CommandType = CommandType.Text
                        ' OleDb binds "?" markers by position, so the AddWithValue calls must
                        ' follow the order of the markers; their names are ignored. If() turns
                        ' Nothing into an empty string.
                        CommandSQL.Parameters.AddWithValue("fileName", If(Parameters.SourceFileName, String.Empty))
                        CommandSQL.Parameters.AddWithValue("tableName", If(nm, String.Empty))
                        .SelectCommand = CommandSQL
                        .Fill(myDataSet)
                        .Dispose()
                    End With
                    CommandSQL.Cancel()

                    ' cnt is True only when Sets already has rows for this file and sheet. Any
                    ' error while looking them up is treated as "none stored", which sends control
                    ' to the new-columns path.
                    cnt = (myDataSet.Tables("Sets").Rows.Count > 0)
                    myDataSet.Dispose()


                Catch e As Exception
                    cnt = False
                End Try

                If cnt Then

                    'Not allowed to change the table settings. Must populate from existing Table Settings
                    Try

                        ' Stored settings are copied into TempSet, filtered by strPath and the
                        ' quoted sheet name. Any failure returns with code 11 and adds nothing to
                        ' DTDString.
                        strSelect = "Insert into TempSet Select ColumnName, Type, Constant, Virtual, Translate_, LookUpKey, Query from Sets where fileName=? and tableName=?"

                        Dim myCommand As New OleDbCommand(strSelect, con3)
                        myCommand.Parameters.AddWithValue("fileName", If(strPath, String.Empty))
                        myCommand.Parameters.AddWithValue("tableName", If(nm, String.Empty))
                        myCommand.ExecuteNonQuery()
                        myCommand.Cancel()

                    Catch e As Exception
                        ' Reported as the insert of new columns below is; nothing is added to
                        ' DTDString.
                        Console.WriteLine(e.Message)
                        ErrStr = ErrStr & vbLf & "Error 10: " & vbLf & e.Message
                        Returned = 11
                        Exit Sub
                    End Try

                Else  'Incorporate New Columns
                    'Allowed to change the table settings. Populate Table Settings (new columns) from Data File

                    Try

                        ' Each schema row gives one TempSet row: the column name, and the DataType
                        ' text from its eighth character on. For example, System.Int32 becomes
                        ' Int32 before XlsColDataType maps it. A result outside 0 to 9 leaves the
                        ' stripped type name as it is.
                        For Each row In TableInfo.Rows
                            strSelect = "Insert into TempSet values ("

                            For Each col In TableInfo.Columns
                                If col.ColumnName = "ColumnName" Then
                                    tstr = row(col).ToString
                                End If
                                If col.ColumnName = "DataType" Then
                                    DataTypeCX = Mid(row(col).ToString, 8)
                                End If
                            Next

                            Select Case XlsColDataType(DataTypeCX)
                                Case 0
                                    DataTypeCX = "string"
                                Case 1
                                    DataTypeCX = "string"
                                Case 2
                                    DataTypeCX = "date"
                                Case 3
                                    DataTypeCX = "number"
                                Case 4
                                    DataTypeCX = "Null"
                                Case 5
                                    DataTypeCX = "logical"
                                Case 6
                                    DataTypeCX = "byte"
                                Case 7
                                    DataTypeCX = "guid"
                                Case 8
                                    DataTypeCX = "time"
                                Case 9
                                    DataTypeCX = "decimal"
                            End Select

                            ' The insert names no columns, so TempSet's first two columns take the
                            ' name and the type. The other five are written as Null.
                            strSelect = strSelect & "?,?,Null,Null,Null,Null,Null)"


                            Dim myCommand As New OleDbCommand(strSelect, con3)
                            myCommand.Parameters.AddWithValue("ColumnName", If(tstr, String.Empty))
                            myCommand.Parameters.AddWithValue("Type", If(DataTypeCX, String.Empty))
                            myCommand.ExecuteNonQuery()
                            myCommand.Cancel()

                        Next
                    Catch e As Exception
                        Console.WriteLine(e.Message)
                        ErrStr = ErrStr & vbLf & "Error 10: " & vbLf & e.Message
                        ' Every failure here sets code 11, so only the text in ErrStr tells
                        ' "Error 10" (a TempSet insert) apart from "Error 11".
                        Returned = 11
                        Exit Sub
                    End Try

                End If

                con3.Dispose()

                ' Sets is read on a fresh connection with the same file and sheet filter as the
                ' first lookup. Only Sets rows are read here, not the rows just staged in TempSet.
                con3 = New OleDbConnection(Database3)
                con3.Open()

                Try
                    'Populate afterwards with Table Settings (with old & new columns)
                    ' The dataset is the DataAdapter's DataSet property.
                    Dim myDataSet1 As DataSet = New DataSet()

                    ' The DataAdapter's data table
                    Dim myDataAdapter1 As New OleDbDataAdapter
                    With myDataAdapter1
                        .TableMappings.Add("Table", "Sets")
                        strSelect = "Select * from Sets where fileName=? and tableName=?"
                        CommandSQL = New OleDbCommand(strSelect, con3)
                        CommandSQL.CommandType = CommandType.Text
                        CommandSQL.Parameters.AddWithValue("fileName", If(Parameters.SourceFileName, String.Empty))
                        CommandSQL.Parameters.AddWithValue("tableName", If(nm, String.Empty))
                        .SelectCommand = CommandSQL
                        .Fill(myDataSet1)
                        .Dispose()
                    End With
                    myDataSet1.AcceptChanges()

                    Dim qq As DataTable
                    qq = myDataSet1.Tables("Sets")
                    Dim QueryRow As DataRow

                    ' cnt is reused here to mean "no lookup key seen yet". With keys on columns A
                    ' and B, the output is a lookup-key element holding two tab-indented column
                    ' elements. With no keys at all, it is the empty element lookup-key/.
                    cnt = True
                    tstr3 = vbLf
                    For Each QueryRow In qq.Rows
                        If QueryRow("LookUpKey").ToString <> String.Empty Then
                            If cnt Then
                                tstr3 = tstr3 & "<lookup-key>" & vbLf
                            End If
                            tstr3 = tstr3 &
                            Chr(9) & "<column name=" & Chr(34) & QueryRow("ColumnName").ToString & Chr(34) & " />" & vbLf
                            cnt = False
                        End If
                    Next
                    If cnt Then
                        tstr3 = tstr3 & "<lookup-key/>"
                    Else
                        tstr3 = tstr3 & "</lookup-key>"
                    End If
                    tstr3 = tstr3 & vbLf & "<columns>" & vbLf

                    ' Rows with an empty ColumnName are skipped. The other column values are
                    ' copied into the attributes as they are, with no escaping. Constant, virtual
                    ' and translate appear only when non-empty.
                    For Each QueryRow In qq.Rows
                        If QueryRow("ColumnName").ToString <> String.Empty Then
                            tstr3 = tstr3 &
                        Chr(9) & "<column name=" & Chr(34) & QueryRow("ColumnName").ToString & Chr(34) &
                        " type=" & Chr(34) & QueryRow("Type").ToString & Chr(34)

                            If QueryRow("Constant").ToString <> String.Empty Then
                                tstr3 = tstr3 & " constant=" & Chr(34) & QueryRow("Constant").ToString & Chr(34)
                            End If

                            If QueryRow("Virtual").ToString <> String.Empty Then
                                tstr3 = tstr3 & " virtual=" & Chr(34) & QueryRow("Virtual").ToString & Chr(34)
                            End If

                            If QueryRow("Translate_").ToString <> String.Empty Then
                                tstr3 = tstr3 & " translate=" & Chr(34) & QueryRow("Translate_").ToString & Chr(34)
                            End If

                            ' Inside a query, double quotes become single quotes, and every line
                            ' break is followed by three tabs so the text nests under the query
                            ' element. The column element is then closed with its own end tag
                            ' instead of being self-closed.
                            If QueryRow("Query").ToString <> String.Empty Then
                                tstr3 = tstr3 & vbLf
                                tstr3 = tstr3 & Chr(9) & Chr(9) & "<query "
                                tstr3 = tstr3 & Replace(Replace(QueryRow("Query").ToString, Chr(34), "'"), vbLf, vbLf & Chr(9) & Chr(9) & Chr(9))
                                tstr3 = tstr3 & vbLf
                                tstr3 = tstr3 & Chr(9) & Chr(9) & "</query>"
                                tstr3 = tstr3 & vbLf
                                tstr3 = tstr3 & Chr(9) & "</column>"
                                tstr3 = tstr3 & vbLf
                            Else
                                tstr3 = tstr3 & " />" & vbLf
                            End If
                        End If
                    Next

                    ' This drops the final vbLf, so the "</columns>" added below starts on the
                    ' next line without a blank line. If no row was emitted, the removed character
                    ' is the vbLf after "<columns>".
                    tstr3 = Mid(tstr3, 1, Len(tstr3) - 1)

                    CommandSQL.Cancel()
                    myDataSet1.Dispose()

                Catch e As Exception
                    Console.WriteLine("Error 11: " & e.Message)
                    ErrStr = ErrStr & vbLf & "Error 11: " & vbLf & e.Message
                    Returned = 11
                    Exit Sub
                End Try


            Else     'Not interested in Table Settings

                ' Without settings, the fragment always has an empty lookup key. Each column gets
                ' only name and type attributes, indented by four spaces instead of a tab.
                tstr3 = vbLf & "<lookup-key/>" & vbLf & "<columns>"
                For Each row In TableInfo.Rows

                    For Each col In TableInfo.Columns
                        If col.ColumnName = "ColumnName" Then
                            tstr = row(col).ToString
                        End If
                        If col.ColumnName = "DataType" Then
                            DataTypeCX = Mid(row(col).ToString, 8)
                        End If
                    Next

                    Select Case XlsColDataType(DataTypeCX)
                        Case 0
                            DataTypeCX = "string"
                        Case 1
                            DataTypeCX = "string"
                        Case 2
                            DataTypeCX = "date"
                        Case 3
                            DataTypeCX = "number"
                        Case 4
                            DataTypeCX = "Null"
                        Case 5
                            DataTypeCX = "logical"
                        Case 6
                            DataTypeCX = "byte"
                        Case 7
                            DataTypeCX = "guid"
                        Case 8
                            DataTypeCX = "time"
                        Case 9
                            DataTypeCX = "decimal"
                    End Select
                    tstr3 = tstr3 & vbLf & "    <column name=" & Chr(34) & tstr & Chr(34) & " type=" & Chr(34) & DataTypeCX & Chr(34) & " />"

                Next
            End If

            tstr3 = tstr3 & vbLf & "</columns>" & vbLf

            ' In export mode 2, every occurrence of the XML-encoded sheet name is replaced by the
            ' encoded name with "$" and "'" removed; for example, Data$ becomes Data. The
            ' replacement covers the whole fragment, so column names that contain the same text
            ' change as well.
            If ExportMode = 2 Then
                tstr3 = Replace(tstr3, XmlConvert.EncodeName(SheetName), XmlConvert.EncodeName(Replace(Replace(SheetName, "$", ""), "'", "")))
            End If

            DTDString = DTDString + tstr3

            ' The source reader and connections are closed only on this success path. con3 is
            ' never opened when SetTransX is not "YES".
            rows.Close()
            CONSRCQ.Close()
            con3.Close()

        Catch e As Exception
            ' Any failure not caught earlier, including schema read errors and setup table errors,
            ' ends here with code 11.
            Console.WriteLine("Error 11: " & e.Message)
            ErrStr = ErrStr & vbLf & "Error 11: " & vbLf & e.Message
            Returned = 11
            Exit Sub
        End Try

    End Sub


    ''' <summary>Hace la transformación Xpath</summary>
    ''' <param>[ByVal Valor As Integer] 1 ->Nodo Database, 2 ->nodo Table, 3 -> Record, ByVal]</param>
    Private Function BuildTagOpen(ByVal tipo As Integer, Optional ByVal NmPos As Integer = 0,
        Optional nname As String = "") As String

        Dim aux2 As String
        Dim aux As String
        Dim cadp As String

        ' tipo picks the level: 1 database, 2 table, 3 record, 4 field. tag1 is the start of the
        ' tag, and tag2 holds the marker naming what to append. Any other tipo leaves both unset,
        ' and the function returns an empty string.
        Select Case tipo
            Case 1
                cadp = Trim(Parameters.tag1Database)
                aux = Trim(Parameters.tag2Database)
            Case 2
                cadp = Trim(Parameters.tag1Table)
                aux = Trim(Parameters.tag2Table)
            Case 3
                cadp = Trim(Parameters.tag1Record)
                aux = Trim(Parameters.tag2Record)
            Case 4
                cadp = Trim(Parameters.tag1Field)
                aux = Trim(Parameters.tag2Field)

        End Select

        ' At the table, record and field levels, the marker text in tag2 chooses between a decoded
        ' name, where "&" becomes "And", and the NmPos number. The database level always uses the
        ' source file name. If no marker matches, nothing is appended.
        If aux <> "" Then
            Select Case tipo
                Case 1
                    aux2 = Replace(XmlConvert.DecodeName(Parameters.SourceFileNameTxt), "&", "And")
                Case 2
                    If InStr(aux, "SourceTableName") > 0 Then
                        aux2 = Replace(XmlConvert.DecodeName(SourceTableName), "&", "And")
                    ElseIf InStr(aux, "SourceTableNumber") > 0 Then
                        aux2 = CStr(NmPos)
                    End If
                Case 3
                    If InStr(aux, "SourceTableName") > 0 Then
                        aux2 = Replace(XmlConvert.DecodeName(SourceTableName), "&", "And")
                    ElseIf InStr(aux, "SourceRecordNumber") > 0 Then
                        aux2 = CStr(NmPos)
                    End If
                Case 4
                    If InStr(aux, "SourceColName") > 0 Then
                        aux2 = Replace(XmlConvert.DecodeName(SourceColumnName), "&", "And")
                    ElseIf InStr(aux, "SourceColNumber") > 0 Then
                        aux2 = CStr(NmPos)
                    End If
            End Select

            ' When the tag ends in "=", the value becomes a quoted attribute. Otherwise it becomes
            ' part of the element name, encoded for XML. For example, "<T_" plus "Sales And Costs"
            ' gives "<T_Sales_x0020_And_x0020_Costs".
            If Right(cadp, 1) = "=" Then
                cadp = cadp & Chr(34) & aux2 & Chr(34)
            Else
                cadp = cadp & XmlConvert.EncodeName(aux2)
            End If
        End If

        Dim cadcomp As String
        ' Only at the field level, tag3Field and tag4Field are appended after a space.
        ' ColumnDataType in that text is replaced by nname quoted, taking the part after its first
        ' dot, so System.String becomes "String".
        cadcomp = Trim(Parameters.tag3Field) & Trim(Parameters.tag4Field)

        If tipo = 4 And cadcomp <> "" Then
            If InStr(cadcomp, "ColumnDataType") > 0 Then
                nname = IIf(InStr(nname, ".") > 0, Mid(nname, InStr(nname, ".") + 1), nname)
                cadcomp = Replace(cadcomp, "ColumnDataType", Chr(34) & nname & Chr(34))
            End If
            cadp = cadp & " " & cadcomp
        End If

        ' A tag still ending in "=" gets an empty quoted value, so the attribute always has a
        ' value. No closing ">" is added here.
        If Right(cadp, 1) = "=" Then
            cadp = cadp & Chr(34) & Chr(34)
        End If
        BuildTagOpen = VB.Trim(cadp)
    End Function

    ''' <summary>Hace la transformación Xpath</summary>
    ''' <param>[ByVal Valor As Integer] 1 ->Nodo Database, 2 ->nodo Table, 3 -> Record, ByVal]</param>
    Private Function BuildTagClose(ByVal tipo As Integer, Optional ByVal NmPos As Integer = 0) As String

        Dim aux2 As String
        Dim cadp As String

        ' The end-tag text for each level comes from its tagEnd parameter. Any tipo outside 1 to 4
        ' gives an empty string.
        Select Case tipo
            Case 1
                cadp = Trim(Parameters.tagEndDatabase)
            Case 2
                cadp = Trim(Parameters.tagEndTable)
            Case 3
                cadp = Trim(Parameters.tagEndRecord)
            Case 4
                cadp = Trim(Parameters.tagEndField)

        End Select

        ' A "|" splits the end tag: the text before it is kept, and everything from "|" on is
        ' replaced by the encoded value that the marker asks for. For example,
        ' "</T_|SourceTableName" with table Sales gives "</T_Sales". If no marker matches, the
        ' text is returned trimmed but otherwise unchanged, "|" included.
        If InStr(cadp, "|") > 0 Then
            Select Case tipo
                Case 1
                    aux2 = Replace(XmlConvert.DecodeName(Parameters.SourceFileNameTxt), "&", "And")
                    cadp = Mid(cadp, 1, InStr(cadp, "|") - 1) & XmlConvert.EncodeName(aux2)
                Case 2
                    If InStr(cadp, "SourceTableName") > 0 Then
                        aux2 = Replace(XmlConvert.DecodeName(SourceTableName), "&", "And")
                        cadp = Mid(cadp, 1, InStr(cadp, "|") - 1) & XmlConvert.EncodeName(aux2)
                    ElseIf InStr(cadp, "SourceTableNumber") > 0 Then
                        aux2 = CStr(NmPos)
                        cadp = Mid(cadp, 1, InStr(cadp, "|") - 1) & XmlConvert.EncodeName(aux2)
                    End If
                Case 3
                    If InStr(cadp, "SourceTableName") > 0 Then
                        aux2 = Replace(XmlConvert.DecodeName(SourceTableName), "&", "And")
                        cadp = Mid(cadp, 1, InStr(cadp, "|") - 1) & XmlConvert.EncodeName(aux2)
                    ElseIf InStr(cadp, "SourceRecordNumber") > 0 Then
                        aux2 = CStr(NmPos)
                        cadp = Mid(cadp, 1, InStr(cadp, "|") - 1) & XmlConvert.EncodeName(aux2)
                    End If
                Case 4
                    If InStr(cadp, "SourceColName") > 0 Then
                        aux2 = Replace(XmlConvert.DecodeName(SourceColumnName), "&", "And")
                        cadp = Mid(cadp, 1, InStr(cadp, "|") - 1) & XmlConvert.EncodeName(aux2)
                    ElseIf InStr(cadp, "SourceColNumber") > 0 Then
                        aux2 = CStr(NmPos)
                        cadp = Mid(cadp, 1, InStr(cadp, "|") - 1) & XmlConvert.EncodeName(aux2)
                    End If

            End Select
        End If
        ' Unlike BuildTagOpen, the value is always XML-encoded here, never quoted. The end-tag
        ' text must therefore match the element-name form of its opening tag.
        BuildTagClose = VB.Trim(cadp)

    End Function
End Module
