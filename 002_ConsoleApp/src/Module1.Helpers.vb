Imports System.Xml
Imports System.Text.RegularExpressions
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

    ''' <summary>-gdtd: the DTD of the XML that the same source and settings give, written to TargetFileName.</summary>
    Public Function ToDtd() As Boolean
        Dim tags As String = ""
        DTDfileWrite()
        If Returned > 0 Then Return False
        For i As Integer = 0 To iAllLast - 1
            SheetName = tblNames(i)
            tags &= TableTag(i + 1) & ", "
        Next
        If Not (Parameters.RidDBtags = "YES" AndAlso iAllLast = 1) Then DTDString = "<!ELEMENT " & BuildTagClose(1, 0) & " ((" & Left(tags, Len(tags) - 2) & ")*)>" & vbLf & DTDString
        IO.File.WriteAllText(Parameters.TargetFileName, DTDString)
        Return True
    End Function

    ''' <summary>-gxsd: the XML schema of the source's tables (as the desktop's CreateXsdSchema makes it), written to TargetFileName.</summary>
    Public Function ToXsd() As Boolean
        Dim ds As DataSet = Nothing, s As String
        For i As Integer = 0 To iAllLast - 1
            SheetName = tblNames(i)
            If Not GetATable() Then Return False
            If ds Is Nothing Then ds = dsAll.Clone Else ds.Merge(dsAll.Clone)
        Next
        s = Replace(ds.GetXmlSchema(), "<?xml version=""1.0"" encoding=""utf-16""?>", "<?xml version=""1.0""?>")
        For i As Integer = 0 To iAllLast - 1
            s = Replace(s, XmlConvert.EncodeName(tblNames(i)), XmlConvert.EncodeName(Replace(Replace(tblNames(i), "$", ""), "'", "")))
        Next
        IO.File.WriteAllText(Parameters.TargetFileName, s)
        Return True
    End Function

    ''' <summary>The table tag of table i (1-based) as the XML carries it.</summary>
    Private Function TableTag(ByVal i As Integer) As String
        SourceTableName = XmlConvert.EncodeName(SheetName)
        Return FixedName(BuildTagClose(2, i))
    End Function

    ''' <summary>A built tag after ExportXmlToFile's renames of SheetName's text: no "$" or "'", no "_fielD_", spaces as "_", no "?".</summary>
    Private Function FixedName(ByVal s As String) As String
        s = Replace(s, XmlConvert.EncodeName(SheetName), XmlConvert.EncodeName(Replace(Replace(SheetName, "$", ""), "'", "")))
        If Parameters.FastXls <> "YES" AndAlso bNeedRevised Then s = Replace(s, "_fielD_", "")
        Return Replace(Replace(s, "_x0020_", "_"), "_x003F_", "")
    End Function

    ''' <summary>The attribute declarations of a built open tag (its name="…" pairs).</summary>
    Private Function AttList(ByVal elem As String, ByVal openTag As String) As String
        Dim s As String = ""
        For Each m As Match In Regex.Matches(openTag, "\s([^\s=""]+)=""")
            s &= " " & FixedName(m.Groups(1).Value) & " CDATA #IMPLIED"
        Next
        Return If(s = "", "", "<!ATTLIST " & elem & s & ">" & vbLf)
    End Function

    ''' <summary>
    ''' Fills DTDString with the declarations of the table, record and field elements (and the root's
    ''' attributes) of the XML, named as BuildTagOpen/BuildTagClose name them. The root's own
    ''' ELEMENT declaration is left to the caller.
    ''' </summary>
    Public Sub DTDfileWrite()
        Dim seen As New Collections.Generic.HashSet(Of String)
        Dim tables As New Collections.Generic.Dictionary(Of String, Collections.Generic.List(Of String))
        Dim inTable As New Collections.Generic.HashSet(Of String)
        Dim rec, fld, cols, atts As String
        DTDString = ""
        If Not (Parameters.RidDBtags = "YES" AndAlso iAllLast = 1) Then DTDString = AttList(BuildTagClose(1, 0), BuildTagOpen(1, 0, ""))
        For t As Integer = 0 To iAllLast - 1
            SheetName = tblNames(t)
            If Not GetATable() Then Exit Sub
            Dim tblTag As String = TableTag(t + 1)
            If Not tables.ContainsKey(tblTag) Then tables(tblTag) = New Collections.Generic.List(Of String) : DTDString &= AttList(tblTag, BuildTagOpen(2, t + 1, ""))
            SourceTableName = XmlConvert.EncodeName(Replace(Replace(SheetName, "$", ""), "'", ""))
            For r As Integer = 1 To Math.Max(1, dsAll.Tables(SheetName).Rows.Count)
                rec = FixedName(BuildTagClose(3, r))
                If inTable.Add(tblTag & vbTab & rec) Then tables(tblTag).Add(rec)
                If Not seen.Add(rec) Then Continue For
                cols = ""
                atts = ""
                For c As Integer = 1 To dsAll.Tables(SheetName).Columns.Count
                    Dim col As DataColumn = dsAll.Tables(SheetName).Columns(c - 1)
                    SourceColumnName = XmlConvert.EncodeName(col.ColumnName)
                    fld = FixedName(BuildTagClose(4, c))
                    cols &= fld & "?, "
                    atts &= " " & FixedName(Replace(Replace(Replace(BuildTagOpen(4, c, col.DataType.ToString), """", ""), " ", "_"), "=", "_")) & " CDATA #IMPLIED"
                    If Parameters.MappingMethod = "E" AndAlso seen.Add(fld) Then DTDString &= "<!ELEMENT " & fld & " (#PCDATA)>" & vbLf & AttList(fld, BuildTagOpen(4, c, col.DataType.ToString))
                Next
                Select Case Parameters.MappingMethod
                    Case "E"
                        DTDString &= "<!ELEMENT " & rec & " (" & Left(cols, Len(cols) - 2) & ")>" & vbLf & AttList(rec, BuildTagOpen(3, r, ""))
                    Case "A"
                        DTDString &= "<!ELEMENT " & rec & " EMPTY>" & vbLf & "<!ATTLIST " & rec & atts & ">" & vbLf
                    Case "R"
                        DTDString &= "<!ELEMENT " & rec & " (#PCDATA)>" & vbLf
                    Case Else
                        DTDString &= "<!ELEMENT " & rec & " EMPTY>" & vbLf
                End Select
            Next
        Next
        For Each kv In tables
            DTDString &= "<!ELEMENT " & kv.Key & " (" & String.Join(" | ", kv.Value) & ")*>" & vbLf
        Next
    End Sub

    ''' <summary>
    ''' The name of DSN number db_ODBCidx (from 1) in this machine's ODBC configuration: the file
    ''' ODBCINI names, else ~/.odbc.ini, else odbc.ini in ODBCSYSINI or /etc; unixODBC's own sections
    ''' [ODBC Data Sources] and [ODBC] are no DSNs.
    ''' </summary>
    Public Function GetOdbcDsnName() As String
        Dim ini As String = Environ("ODBCINI"), n As Integer = 0
        If ini = "" Then ini = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/.odbc.ini"
        If Not IO.File.Exists(ini) Then ini = If(Environ("ODBCSYSINI") = "", "/etc", Environ("ODBCSYSINI")) & "/odbc.ini"
        For Each m As Match In Regex.Matches(IO.File.ReadAllText(ini), "^\s*\[([^\]]+)\]", RegexOptions.Multiline)
            If m.Groups(1).Value <> "ODBC Data Sources" AndAlso m.Groups(1).Value <> "ODBC" Then
                n += 1
                If n = Parameters.db_ODBCidx Then Return m.Groups(1).Value
            End If
        Next
        Return ""
    End Function
End Module
