' Stand-in for System.Data.OleDb (Mono has no OLE DB) with the Jet/ACE providers, compiled into the
' console program: only the classes and members the console calls. A Jet database file (.mdb,
' TEMP_XLS, TableSettings) is a SQLite database through Mono.Data.Sqlite; a workbook
' (Extended Properties="Excel ...") is read through ExcelDataReader, each sheet as table "Name$",
' ranges such as [Sheet1$A5:IV5], hdr=no giving columns F1...Fn, types guessed from the first rows.
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Class OleDbException
        Inherits Exception
        Sub New(message As String, Optional inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub
    End Class

    Friend Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Friend Class OleDbConnection
        Implements IDisposable
        Public Property ConnectionString As String
        Friend Db As SqliteConnection
        Friend Book As DataSet
        Friend Hdr, Imex As Boolean
        ' The workbooks read so far, by full path, with the file's time of last write: the console
        ' opens one workbook many times in a run, and a workbook is only read here, never changed.
        Private Shared ReadOnly Books As New Collections.Generic.Dictionary(Of String, KeyValuePair(Of Date, DataSet))

        Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Db Is Nothing And Book Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Sub Open()
            Dim b As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim src As String = b("Data Source"), ext As String = ""
            If b.ContainsKey("Extended Properties") Then ext = b("Extended Properties")
            If Not File.Exists(src) Then Throw New OleDbException("Could not find file '" & src & "'.")
            If Not ext.StartsWith("Excel", StringComparison.OrdinalIgnoreCase) Then
                Db = New SqliteConnection("Data Source=" & src)
                Db.Open()
                Return
            End If
            Hdr = Not Regex.IsMatch(ext, "hdr\s*=\s*no", RegexOptions.IgnoreCase)
            Imex = Regex.IsMatch(ext, "imex\s*=\s*1", RegexOptions.IgnoreCase)
            Dim key As String = Path.GetFullPath(src), written As Date = File.GetLastWriteTimeUtc(src)
            If Books.ContainsKey(key) AndAlso Books(key).Key = written Then
                Book = Books(key).Value
                Return
            End If
            Book = New DataSet
            Using s = File.Open(src, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), r = ExcelDataReader.ExcelReaderFactory.CreateReader(s)
                Do
                    Dim t = Book.Tables.Add(r.Name)
                    For i = 1 To r.FieldCount
                        t.Columns.Add(Nothing, GetType(Object))
                    Next
                    While r.Read()
                        Dim v(r.FieldCount - 1) As Object
                        For i = 0 To r.FieldCount - 1
                            v(i) = r.GetValue(i)
                        Next
                        t.Rows.Add(v)
                    End While
                Loop While r.NextResult()
            End Using
            Books(key) = New KeyValuePair(Of Date, DataSet)(written, Book)
        End Sub

        Sub Close()
            If Db IsNot Nothing Then Db.Close()
            Db = Nothing
            Book = Nothing
        End Sub

        Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ' The tables (sheets as "Name$", quoted when the name holds other than letters, digits
        ' and "_"), sorted by name as the provider lists them.
        Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            ' Both arguments are ignored, and only TABLE_NAME and TABLE_TYPE columns come back,
            ' with every row typed TABLE. The OLE DB tables rowset, by contrast, filters by the
            ' restrictions, also lists views and system tables, and carries catalog, schema, GUID
            ' and date columns.
            Dim t As New DataTable("Tables")
            t.Columns.Add("TABLE_NAME")
            t.Columns.Add("TABLE_TYPE")
            If Book Is Nothing Then
                For Each r As DataRow In New OleDbCommand("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%'", Me).Run().Rows
                    t.Rows.Add(r(0), "TABLE")
                Next
            Else
                For Each s As DataTable In Book.Tables
                    t.Rows.Add(If(Regex.IsMatch(s.TableName, "^\w+$"), s.TableName & "$", "'" & s.TableName & "$'"), "TABLE")
                Next
            End If
            t.DefaultView.Sort = "TABLE_NAME"
            Return t.DefaultView.ToTable()
        End Function
    End Class

    Friend Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        ''' <summary>
        ''' CommandType is stored but never read, so every command runs as plain text. OleDbCommand
        ''' would handle StoredProcedure or TableDirect differently.
        ''' </summary>
        Public Property CommandType As CommandType
        Private ReadOnly sq As New SqliteCommand

        Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public ReadOnly Property Parameters As SqliteParameterCollection
            Get
                Return sq.Parameters
            End Get
        End Property

        ''' <summary>
        ''' This stub's Cancel does nothing, whereas OleDbCommand.Cancel tries to stop a command
        ''' that is running.
        ''' </summary>
        Sub Cancel()
        End Sub

        Function ExecuteNonQuery() As Integer
            If Connection.Db Is Nothing Then Throw New OleDbException("Operation must use an updateable query.")
            Try
                sq.Connection = Connection.Db
                sq.CommandText = CommandText
                Return sq.ExecuteNonQuery()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Run())
        End Function

        ' The whole result as a table. Where Jet turns the text given to a date column into a date,
        ' SQLite keeps the text (as a number when it looks like one): it is read back as a date.
        Friend Function Run() As DataTable
            Dim t As New DataTable
            If Connection.Book IsNot Nothing Then Return Sheet()
            Try
                sq.Connection = Connection.Db
                sq.CommandText = CommandText
                Using r = sq.ExecuteReader()
                    For i = 0 To r.FieldCount - 1
                        t.Columns.Add(r.GetName(i), r.GetFieldType(i))
                    Next
                    While r.Read()
                        Dim v(r.FieldCount - 1) As Object
                        For i = 0 To r.FieldCount - 1
                            If r.IsDBNull(i) OrElse t.Columns(i).DataType IsNot GetType(Date) Then
                                v(i) = r.GetValue(i)
                            Else
                                Try
                                    v(i) = CDate(r.GetString(i))
                                Catch ex As InvalidCastException
                                    v(i) = CDate(CStr(r.GetDouble(i)))
                                End Try
                            End If
                        Next
                        t.Rows.Add(v)
                    End While
                End Using
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            End Try
            Return t
        End Function

        ' "SELECT * FROM [Sheet$]" or "[Sheet$A1:IV1]": the used cells of the sheet or range; the first
        ' row names the columns unless hdr=no. A column takes the type most of its first 8 values have,
        ' text when they are mixed and IMEX=1; a value of another type reads as null (as text with IMEX=1).
        Private Function Sheet() As DataTable
            Dim m = Regex.Match(CommandText, "^\s*SELECT\s+\*\s+FROM\s+\['?(.+?)'?\$'?(?:([A-Z]+)(\d+):([A-Z]+)(\d+))?'?\]\s*$", RegexOptions.IgnoreCase)
            ' On a workbook, only SELECT * FROM [sheet$] or [sheet$range] is understood here, and
            ' Parameters are never applied. Jet accepts general SQL over sheets, with column
            ' lists, WHERE and parameters, all of which this stub rejects or drops.
            If Not m.Success OrElse Not Connection.Book.Tables.Contains(m.Groups(1).Value) Then
                Throw New OleDbException("The Microsoft Jet database engine could not find the object '" & CommandText & "'.")
            End If
            Dim s = Connection.Book.Tables(m.Groups(1).Value)
            Dim r0 = 0, c0 = 0, r1 = s.Rows.Count - 1, c1 = s.Columns.Count - 1
            If m.Groups(2).Success Then
                c0 = ColumnNumber(m.Groups(2).Value) : r0 = CInt(m.Groups(3).Value) - 1
                c1 = Math.Min(c1, ColumnNumber(m.Groups(4).Value)) : r1 = Math.Min(r1, CInt(m.Groups(5).Value) - 1)
            End If
            While r1 >= r0 AndAlso s.Rows(r1).ItemArray.All(Function(x) IsDBNull(x))
                r1 -= 1
            End While
            While c1 >= c0 AndAlso s.Rows.Cast(Of DataRow).All(Function(x) IsDBNull(x(c1)))
                c1 -= 1
            End While
            If Connection.Hdr Then r0 += 1
            Dim t As New DataTable(m.Groups(1).Value)
            For c = c0 To c1
                Dim n As String = If(Connection.Hdr, s.Rows(r0 - 1)(c).ToString, "")
                If n = "" Or t.Columns.Contains(n) Then n = "F" & (c - c0 + 1)
                Dim ty = (From i In Enumerable.Range(r0, Math.Max(0, Math.Min(8, r1 - r0 + 1))) Where Not IsDBNull(s.Rows(i)(c))
                          Group By x = s.Rows(i)(c).GetType() Into k = Count() Order By k Descending, x Is GetType(String) Select x).ToList()
                t.Columns.Add(n, If(ty.Count = 0 Or (ty.Count > 1 And Connection.Imex), GetType(String), ty(0)))
            Next
            For i = r0 To r1
                Dim v(c1 - c0) As Object
                For c = c0 To c1
                    Dim x = s.Rows(i)(c), ct = t.Columns(c - c0).DataType
                    v(c - c0) = If(IsDBNull(x) OrElse x.GetType() Is ct, x, If(ct Is GetType(String) And Connection.Imex, x.ToString, DBNull.Value))
                Next
                t.Rows.Add(v)
            Next
            Return t
        End Function

        Private Shared Function ColumnNumber(letters As String) As Integer
            For Each ch In letters.ToUpper
                ColumnNumber = ColumnNumber * 26 + AscW(ch) - 64
            Next
            Return ColumnNumber - 1
        End Function
    End Class

    Friend Class OleDbDataReader
        Private ReadOnly R As DataTableReader
        Sub New(t As DataTable)
            R = New DataTableReader(t)
        End Sub

        Function Read() As Boolean
            Return R.Read()
        End Function
        Sub Close()
            R.Close()
        End Sub
        Function GetSchemaTable() As DataTable
            Return R.GetSchemaTable()
        End Function
        ReadOnly Property FieldCount As Integer
            Get
                Return R.FieldCount
            End Get
        End Property
        Function IsDBNull(i As Integer) As Boolean
            Return R.IsDBNull(i)
        End Function
        Function GetValue(i As Integer) As Object
            Return R.GetValue(i)
        End Function
        Function GetDateTime(i As Integer) As Date
            Return R.GetDateTime(i)
        End Function
        Function GetDouble(i As Integer) As Double
            Return R.GetDouble(i)
        End Function
        Function GetBoolean(i As Integer) As Boolean
            Return R.GetBoolean(i)
        End Function
        Function GetByte(i As Integer) As Byte
            Return R.GetByte(i)
        End Function
        Function GetGuid(i As Integer) As Guid
            Return R.GetGuid(i)
        End Function
        Function GetTimeSpan(i As Integer) As TimeSpan
            Return R.GetValue(i)
        End Function
        Function GetDecimal(i As Integer) As Decimal
            Return R.GetDecimal(i)
        End Function

        ' The provider's type names, such as "DBTYPE_WVARCHAR" and "DBTYPE_R8".
        Function GetDataTypeName(i As Integer) As String
            Select Case Type.GetTypeCode(R.GetFieldType(i))
                Case TypeCode.String : Return "DBTYPE_WVARCHAR"
                Case TypeCode.Double : Return "DBTYPE_R8"
                Case TypeCode.DateTime : Return "DBTYPE_DATE"
                Case TypeCode.Boolean : Return "DBTYPE_BOOL"
                Case TypeCode.Decimal : Return "DBTYPE_NUMERIC"
                Case TypeCode.Int64 : Return "DBTYPE_I8"
                Case TypeCode.Int32 : Return "DBTYPE_I4"
                Case TypeCode.Byte : Return "DBTYPE_UI1"
            End Select
            Return If(R.GetFieldType(i) Is GetType(Guid), "DBTYPE_GUID", "DBTYPE_VARIANT")
        End Function
    End Class

    Friend Class OleDbDataAdapter
        Implements IDisposable
        Public Property SelectCommand As OleDbCommand
        Public ReadOnly Property TableMappings As New Common.DataTableMappingCollection

        ' The rows go to the table that TableMappings gives for "Table", added to or created.
        Function Fill(dataSet As DataSet) As Integer
            Dim t = SelectCommand.Run()
            t.TableName = If(TableMappings.Contains("Table"), TableMappings("Table").DataSetTable, "Table")
            dataSet.Merge(t)
            Return t.Rows.Count
        End Function

        Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
