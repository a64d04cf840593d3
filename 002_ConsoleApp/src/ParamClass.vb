Imports System.IO

Namespace Global.Common

    ''' <summary>Database kinds of default.cfg's DatabaseType (0 Oracle, 1 MS SQL Server, 2 MySQL, 3 ODBC).</summary>
    Public Enum BaseType
        BASE_ORACLE = 0
        BASE_MSSQL = 1
        BASE_MYSQL = 2
        BASE_ODBC = 3
    End Enum

    ''' <summary>
    ''' Every setting of one run: default.cfg's values, then the switches. Setters keep the spelling
    ''' the callers compare with (YES/NO, E/A/R/H, NS/WS/DG/WD/TX upper case; xml/dtd/xsd lower case)
    ''' and raise Module1.ErFlag on a bad value, leaving the old value in place.
    ''' </summary>
    Public Class ParamClass
        ''' <summary>
        ''' These defaults are assigned directly, without the setters, so each must already be in
        ''' the spelling its setter would store (YES/NO upper case, xml lower case). The empty
        ''' source name keeps IsEmpty true until a file is set or UseDbConnection becomes YES.
        ''' </summary>
        Private m_SourceFileName As String = ""
        Private m_TargetTypeName As String = "xml"
        Private m_TargetFileName As String = ""
        Private m_MappingMethod As String = "E"
        Private m_WritingMethod As String = "NS"
        Private m_NeedXSLtemplate As String = "NO"
        Private m_NeedXLSheader As String = "YES"
        Private m_Scenario As String = "NO"
        Private m_NeedLogo As String = "YES"
        Private m_NeedProgresBar As String = "YES"
        Private m_FastXls As String = "NO"
        Private m_Delimited As String = "NO"
        Private m_Clear13 As String = "NO"
        Private m_EncodeLow As String = "NO"
        Private m_EmptyTags As String = "YES"
        Private m_UTF8 As String = "YES"
        Private m_SetTransX As String = "NO"
        Private m_RidDBtags As String = "YES"
        Private m_ReplaceChrMnemCode As String = "NO"
        Private m_UseDbConnection As String = "NO"
        Private m_DatabaseType As BaseType = BaseType.BASE_ORACLE

        ''' <summary>
        ''' From here on the settings are plain public fields. Nothing checks what is written to
        ''' them, and a bad value never raises ErFlag, unlike the properties further down.
        ''' </summary>
        Public SourceTblName_Num As String = "¤¤¤¤¤"
        Public TableSettings As String = ""
        Public WordWdth As Integer = 80
        Public DelimitedChr As Char = ";"c

        Public tag1Database As String = "database name="
        Public tag2Database As String = "SourceDBName"
        Public tagEndDatabase As String = "database"
        Public tag1Table As String = "table name="
        Public tag2Table As String = "SourceTableName"
        Public tagEndTable As String = "table"
        Public tag1Record As String = ""
        Public tag2Record As String = "SourceTableName"
        Public tagEndRecord As String = "|SourceTableName|"
        Public tag1Field As String = ""
        Public tag2Field As String = "SourceColName"
        Public tag3Field As String = ""
        Public tag4Field As String = ""
        Public tagEndField As String = "|SourceColName|"

        Public TitleFont As String = "Courier, sans-serif"
        Public TitleFClr As String = "black"
        Public TitleBClr As String = "lightblue"
        Public TitleStyle As String = "Regular"
        Public TitleSize As String = "8"
        Public OddFont As String = "Courier, sans-serif"
        Public OddFClr As String = "darkblue"
        Public OddBClr As String = "lightyellow"
        Public OddStyle As String = "Regular"
        Public OddSize As String = "8"
        Public EvenFont As String = "Courier, sans-serif"
        Public EvenFClr As String = "black"
        Public EvenBClr As String = "white"
        Public EvenStyle As String = "Regular"
        Public EvenSize As String = "8"
        Public BgClr As String = "white"
        Public BorderClr As String = "black"
        Public BorderClrLgt As String = "white"
        Public BorderClrDrk As String = "white"
        Public BorderW As String = "0"
        Public CellP As String = "1"
        Public CellS As String = "2"

        ''' <summary>
        ''' Connection details are kept exactly as given. Among the database settings, only
        ''' UseDbConnection and DatabaseType are checked.
        ''' </summary>
        Public db_UserName As String = ""
        Public db_Password As String = ""
        Public db_Name As String = ""
        Public db_InitCtlg As String = ""
        Public db_SQLstr As String = ""
        Public db_ODBCidx As Short = -1

        ' Stores value when it is one of allowed (after case folding), else raises ErFlag.
        Private Shared Sub SetChoice(ByRef field As String, ByVal value As String, ByVal allowed As String)
            ' Array.IndexOf matches whole items exactly and with case, so every caller trims and
            ' folds case before the call. The list must hold no spaces: "YES, NO" would make " NO"
            ' unmatchable. For example, " yes " becomes "YES" at index 0 and is stored, while "Y"
            ' or "" gives -1, which sets ErFlag and leaves the field as it was. ErFlag is only
            ' ever set here, never cleared.
            If Array.IndexOf(allowed.Split(","c), value) >= 0 Then field = value Else ConsoleApp.Module1.ErFlag = True
        End Sub

        Public Property SourceFileName() As String
            Get
                Return m_SourceFileName
            End Get
            Set(ByVal value As String)
                ' File.Exists is false for "", for a folder and for a missing file. So this setter
                ' cannot clear the source name: trying raises ErFlag and keeps the old name. The
                ' path is stored as given, without being made full.
                If File.Exists(value) Then m_SourceFileName = value Else ConsoleApp.Module1.ErFlag = True
            End Set
        End Property

        ''' <summary>The source's file name without its folder.</summary>
        Public ReadOnly Property SourceFileNameTxt() As String
            Get
                ' Backslashes become slashes only for the search; both are one character, so the
                ' position also fits the original string. For example, "C:\data\book.xlsx" gives
                ' 8, and Mid from 9 gives "book.xlsx". A name with no separator gives 0, so Mid
                ' from 1 returns it whole.
                Return Mid(m_SourceFileName, InStrRev(Replace(m_SourceFileName, "\", "/"), "/") + 1)
            End Get
        End Property

        ''' <summary>The source's extension in upper case: XLS, XLSX, MDB, DOC, TXT, CSV…</summary>
        Public ReadOnly Property SourceTypeName() As String
            Get
                Dim s As String = SourceFileNameTxt
                ' The text after the last dot is taken, so "archive.tar.gz" gives "GZ". A name
                ' with no dot gives "", and so does a trailing dot such as "file.", because Mid
                ' past the end returns "".
                Return If(InStr(s, ".") > 0, UCase(Mid(s, InStrRev(s, ".") + 1)), "")
            End Get
        End Property

        Public Property TargetTypeName() As String
            Get
                Return m_TargetTypeName
            End Get
            Set(ByVal value As String)
                ' The value is folded to lower case, so "XML" is stored as "xml". Any other kind,
                ' such as "html", raises ErFlag and keeps the previous kind.
                SetChoice(m_TargetTypeName, LCase(Trim(value)), "xml,dtd,xsd")
            End Set
        End Property

        Public Property TargetFileName() As String
            Get
                Return m_TargetFileName
            End Get
            Set(ByVal value As String)
                ' An empty value is accepted and clears the target. Otherwise only the folder is
                ' checked: GetFullPath resolves a relative name against the current directory, and
                ' the file itself need not exist yet.
                If value = "" OrElse Directory.Exists(Path.GetDirectoryName(Path.GetFullPath(value))) Then m_TargetFileName = value Else ConsoleApp.Module1.ErFlag = True
            End Set
        End Property

        Public Property MappingMethod() As String
            Get
                Return m_MappingMethod
            End Get
            Set(ByVal value As String)
                ' The allowed values are E, A, R and H after upper-casing. In the tests, -ma
                ' writes columns as attributes, -mr adds a table element with the xsi namespace,
                ' and -mh leaves row values such as Bolt out.
                SetChoice(m_MappingMethod, UCase(Trim(value)), "E,A,R,H")
            End Set
        End Property

        Public Property WritingMethod() As String
            Get
                Return m_WritingMethod
            End Get
            Set(ByVal value As String)
                ' In the tests, WS writes an inline xs:element schema, DG adds msdata:rowOrder,
                ' and TX writes column elements inside a dataset element.
                SetChoice(m_WritingMethod, UCase(Trim(value)), "NS,WS,DG,WD,TX")
            End Set
        End Property

        Public Property NeedXSLtemplate() As String
            Get
                Return m_NeedXSLtemplate
            End Get
            Set(ByVal value As String)
                ' Like every YES/NO switch below, "yes" or " Yes " is stored as "YES". Words such
                ' as "Y", "TRUE" or "1" are refused, because the list holds only the two words.
                SetChoice(m_NeedXSLtemplate, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property NeedXLSheader() As String
            Get
                Return m_NeedXLSheader
            End Get
            Set(ByVal value As String)
                SetChoice(m_NeedXLSheader, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property Scenario() As String
            Get
                Return m_Scenario
            End Get
            Set(ByVal value As String)
                SetChoice(m_Scenario, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property NeedLogo() As String
            Get
                Return m_NeedLogo
            End Get
            Set(ByVal value As String)
                SetChoice(m_NeedLogo, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property NeedProgresBar() As String
            Get
                Return m_NeedProgresBar
            End Get
            Set(ByVal value As String)
                SetChoice(m_NeedProgresBar, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property FastXls() As String
            Get
                Return m_FastXls
            End Get
            Set(ByVal value As String)
                SetChoice(m_FastXls, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property Delimited() As String
            Get
                Return m_Delimited
            End Get
            Set(ByVal value As String)
                SetChoice(m_Delimited, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property Clear13() As String
            Get
                Return m_Clear13
            End Get
            Set(ByVal value As String)
                SetChoice(m_Clear13, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property EncodeLow() As String
            Get
                Return m_EncodeLow
            End Get
            Set(ByVal value As String)
                SetChoice(m_EncodeLow, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property EmptyTags() As String
            Get
                Return m_EmptyTags
            End Get
            Set(ByVal value As String)
                SetChoice(m_EmptyTags, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property UTF8() As String
            Get
                Return m_UTF8
            End Get
            Set(ByVal value As String)
                SetChoice(m_UTF8, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property SetTransX() As String
            Get
                Return m_SetTransX
            End Get
            Set(ByVal value As String)
                SetChoice(m_SetTransX, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property RidDBtags() As String
            Get
                Return m_RidDBtags
            End Get
            Set(ByVal value As String)
                SetChoice(m_RidDBtags, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property ReplaceChrMnemCode() As String
            Get
                Return m_ReplaceChrMnemCode
            End Get
            Set(ByVal value As String)
                SetChoice(m_ReplaceChrMnemCode, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property UseDbConnection() As String
            Get
                Return m_UseDbConnection
            End Get
            Set(ByVal value As String)
                SetChoice(m_UseDbConnection, UCase(Trim(value)), "YES,NO")
            End Set
        End Property

        Public Property DatabaseType() As BaseType
            Get
                Return m_DatabaseType
            End Get
            Set(ByVal value As BaseType)
                ' An enum variable can hold any Integer, for example CType(7, BaseType). This
                ' range check keeps the stored value to the four defined kinds, 0 to 3. The check
                ' does not short-circuit, but both sides are plain comparisons.
                If value >= BaseType.BASE_ORACLE And value <= BaseType.BASE_ODBC Then m_DatabaseType = value Else ConsoleApp.Module1.ErFlag = True
            End Set
        End Property

        ''' <summary>Nothing to convert: no source file and no database connection.</summary>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                ' UseDbConnection can be compared with "YES" exactly because its setter
                ' upper-cases. TargetFileName plays no part here.
                Return m_SourceFileName = "" And m_UseDbConnection <> "YES"
            End Get
        End Property
    End Class
End Namespace
