Imports System.Data.OleDb

Partial Module Module1
    ''' <summary>Set when Xls2Mdb or Txt2Mdb had to add "_fielD_" to the column names; the XML and XSL drop it again.</summary>
    Public bNeedRevised As Boolean
    Public bFirstLine As Boolean
    ''' <summary>The source table loaded by GetATable, under the name SheetName.</summary>
    Public dsAll As DataSet

    ''' <summary>Excel column letters: 1 is A, 26 is Z, 27 is AA, 256 is IV.</summary>
    Public Function ColumnName(ByVal n As Integer) As String
        Return If(n > 26, ColumnName((n - 1) \ 26), "") & Chr(65 + (n - 1) Mod 26)
    End Function

    ''' <summary>Header text or a file name made a plain Jet name: letters, digits and "_", not led by a digit, at most 64 characters.</summary>
    Public Function RightFieldName(ByVal name As String) As String
        Dim s As String = ""
        For Each c As Char In Trim(name)
            s &= If(Char.IsLetterOrDigit(c), c, "_"c)
        Next
        If s = "" OrElse Char.IsDigit(s.Chars(0)) Then s = "_" & s
        Return Left(s, 64)
    End Function

    ''' <summary>A ScnrSets level: the number in the text, at least 1.</summary>
    Public Function GetLevel(ByVal lvl As String) As Integer
        Return Math.Max(1, CInt(Val(lvl)))
    End Function

    ''' <summary>
    ''' Kind of a column type given as a .NET type name ("String", "Int32" …) or an OLE DB type name
    ''' ("WVARCHAR", "R8" …): 1 text, 2 date, 3 number, 4 null, 5 logical, 6 byte, 7 guid, 8 time,
    ''' 9 decimal, 0 anything else (read as text).
    ''' </summary>
    Public Function XlsColDataType(ByVal typeName As String) As Integer
        Select Case UCase(typeName)
            Case "STRING", "CHAR", "WVARCHAR", "VARCHAR", "WCHAR", "BSTR", "WLONGVARCHAR", "LONGVARCHAR"
                Return 1
            Case "DATETIME", "DATE", "DBDATE", "DBTIMESTAMP", "FILETIME"
                Return 2
            Case "DOUBLE", "SINGLE", "INT16", "INT32", "INT64", "UINT16", "UINT32", "UINT64", "SBYTE", "R4", "R8", "I1", "I2", "I4", "I8", "UI2", "UI4", "UI8"
                Return 3
            Case "DBNULL", "EMPTY", "NULL"
                Return 4
            Case "BOOLEAN", "BOOL"
                Return 5
            Case "BYTE", "UI1"
                Return 6
            Case "GUID"
                Return 7
            Case "TIMESPAN", "DBTIME"
                Return 8
            Case "DECIMAL", "NUMERIC", "VARNUMERIC", "CY"
                Return 9
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' The OLE DB connection string of the source. A database server is reached directly; an
    ''' Access file and (FastXls=YES) a workbook directly; other workbooks, Word documents and text
    ''' files are first copied into TEMP_XLS.mdb by Xls2Mdb, Doc2Mdb or Txt2Mdb. Returns "" when that
    ''' copy fails (Returned and ErrStr then tell why).
    ''' </summary>
    Public Function ConnectionString() As String
        Dim src As String = Parameters.SourceFileName
        If Parameters.UseDbConnection = "YES" Then
            Select Case Parameters.DatabaseType
                Case Common.BaseType.BASE_ORACLE
                    Return "Provider=MSDAORA; Data Source=" & Parameters.db_Name & "; User ID=" & Parameters.db_UserName & "; Password=" & Parameters.db_Password & ";"
                Case Common.BaseType.BASE_MSSQL
                    Return "Provider=SQLOLEDB.1;Password=" & Parameters.db_Password & ";Persist Security Info=True;User ID=" & Parameters.db_UserName & ";Initial Catalog=" & Parameters.db_InitCtlg & ";Data Source=" & Parameters.db_Name & ";"
                Case Common.BaseType.BASE_MYSQL
                    Return "Provider=MySqlProv;Data Source=" & Parameters.db_Name & ";Integrated Security=;Password=" & Parameters.db_Password & ";User ID=" & Parameters.db_UserName & ";Location=" & Parameters.db_InitCtlg & ";Extended Properties="
            End Select
        End If
        Select Case Parameters.SourceTypeName
            Case "MDB"
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & src
            Case "ACCDB"
                Return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & src
            Case "XLS", "XLSX"
                If Parameters.FastXls = "YES" Then Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & src & ";Extended Properties=""Excel 8.0;IMEX=1" & IIf(allowHdr, "", ";hdr=no") & """"
                If Not Xls2Mdb() Then Return ""
            Case "DOC"
                If Not Doc2Mdb() Then Return ""
            Case Else
                If Not Txt2Mdb(bUseDbConnection) Then Return ""
        End Select
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "TEMP_XLS.mdb"
    End Function

    ''' <summary>Loads table SheetName of the source into dsAll (a DataSet and table of that name).</summary>
    Public Function GetATable() As Boolean
        Try
            If SourceConnectionString = "" Then SourceConnectionString = ConnectionString()
            If SourceConnectionString = "" Then Return False
            dsAll = New DataSet(SheetName)
            Dim con As New OleDbConnection(SourceConnectionString)
            Dim da As New OleDbDataAdapter
            con.Open()
            da.TableMappings.Add("Table", SheetName)
            da.SelectCommand = New OleDbCommand("SELECT * FROM [" & SheetName & "]", con)
            da.Fill(dsAll)
            con.Close()
            Return True
        Catch ex As Exception
            If bWarnings Then Console.WriteLine("error 3: Source Table doesnt exist" & vbLf & ex.Message)
            ErrStr &= vbLf & ex.Message
            Returned = 3
            Return False
        End Try
    End Function

    ''' <summary>Fills arrSheetsList with the workbook's sheet names (no "$", no quotes) and returns their count.</summary>
    Public Function SheetsList() As Integer
        Dim con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Parameters.SourceFileName & ";Extended Properties=""Excel 8.0;hdr=no""")
        Dim n As Integer = 0
        con.Open()
        For Each dr As DataRow In con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"}).Rows
            Dim nm As String = Replace(dr("TABLE_NAME"), "'", "")
            If Right(nm, 1) = "$" Then
                ReDim Preserve arrSheetsList(n)
                arrSheetsList(n) = Left(nm, Len(nm) - 1)
                n += 1
            End If
        Next
        con.Close()
        Return n
    End Function

    Public Function ToDtd() As Boolean
        Throw New NotImplementedException("ToDtd")
    End Function

    Public Function ToXsd() As Boolean
        Throw New NotImplementedException("ToXsd")
    End Function

    Public Sub DTDfileWrite()
        Throw New NotImplementedException("DTDfileWrite")
    End Sub

    Public Function GetOdbcPath() As String
        Throw New NotImplementedException("GetOdbcPath")
    End Function
End Module
