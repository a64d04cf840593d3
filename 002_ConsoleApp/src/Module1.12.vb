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

    Public Function ConnectionString() As String
        Throw New NotImplementedException("ConnectionString")
    End Function

    Public Function GetATable() As Boolean
        Throw New NotImplementedException("GetATable")
    End Function

    Public Function SheetsList() As Integer
        Throw New NotImplementedException("SheetsList")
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
