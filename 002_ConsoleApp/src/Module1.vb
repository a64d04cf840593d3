Imports System.IO
Imports System.Threading
Imports System.Data.Common
Imports System.Xml
Imports Common
Imports System.Reflection

Partial Module Module1
    Public Prm As New Common.ParamClass
    Public IsDemo As Boolean = False
    Public allowHdr As Boolean = True
    Public ErFlag As Boolean
    Public bWarnings As Boolean = True
    Public bAll As Boolean = False
    Public bSprt As Boolean = True
    Public bDOMSAX As Boolean = False
    Public bXls2Mdb As Boolean = False
    Public iAll As Integer = 0
    Public iAllLast As Integer = 0
    Public arrSheetsList(0) As String
    Public SheetsCount As Integer = 0
    Public strXlsFormula As String = ""
    Public strXlsFormat As String = ""
    Public strPath As String = ""
    Public TargetFileName_ As String
    Public Returned As Integer = 0
    Public StopThread As Boolean = False
    Public DTDString As String
    Public Thread1 As System.Threading.Thread
    Public Thread2 As System.Threading.Thread
    Public tblNames() As String
    Public AppPath As String = Replace(Replace(System.Reflection.Assembly.GetExecutingAssembly().Location(), "XMLConverterCmd.exe", ""), "XMLCON~1.EXE", "")
    Public bConsoleApp As Boolean = True
    Public bConsoleAppExprd As Boolean = False
    Public bRegTitle As Boolean = False
    Public HelpDoc As String = "Df32215552d4563EB2"

    Public RegTitle1 As String
    Public RegTitle2 As String
    Public RegTitle3 As String
    Public RegTitle4 As String

    Public ErrStr As String = Now

    Public ODBCmemory As Boolean = False

    Private fileNumber As Integer
    Private ExportMode As Integer
    Private SheetName As String
    Private CurrentFileName As String
    Private SourceConnectionString As String
    Private SourceDataSet As System.Data.DataSet
    Private commandArgs() As String
    Private SourceTableName As String
    Private SourceColumnName As String
    Private CurrentValue As String
    Private startTime As Double
    Private endTime As Double
    Private bUseDbConnection As Boolean
    Private TagSuffix As String
    Private dotCount As Integer = 70
    Private progressLabel As String = "Please wait"
    Private useSourceTableList As Boolean = False
    Private workFinished As Object = False
    Private processStarted As Boolean = False


    Public Function Main(ByVal args As String()) As Integer
        startTime = DateAndTime.Timer
        Parameters = Prm

        Dim SaveMyTime As New ConverterOptions

        With SaveMyTime
            .AppTitle = "XML Converter Cmd"
            .AppVersion = 3.47 * Month(Now) / Month(Now)
            .ProductCode = "56509"
            .ProductKey = "google[8]"
            .TrialDays = CInt(30 * Year(Now) / Year(Now))
            .RegCode = ""
            .ExpireDays = CInt(90 * Month(Now) / Month(Now))
            .BufferSize = 1024
            .ProductName = "XML Converter"
            .RegistrySection = "SystemUpgrade"
            .InitApp(args)

            If .IsRegExpired = True Then
                Return 0
            End If

            bConsoleApp = .CurrentStatus
            bConsoleAppExprd = .IsExpired
        End With

        IsDemo = bConsoleApp = True AndAlso bConsoleAppExprd = True
        If IsDemo Then
            Console.WriteLine("")
            Console.WriteLine("SOFTWARE WORKS IN DEMO MODE.")
            Console.WriteLine("FOR REGISTRATION PLEASE, CONTACT US - sales@converter-vendor.example")
        End If

        Call LoadOrCreateConfig()

        TagSuffix = IIf(Parameters.Clear13 = "YES", "", Chr(13))

        If Parameters.DatabaseType = BaseType.BASE_ODBC And Parameters.UseDbConnection = "YES" Then
            Try
                Dim strSystemFile, strTEMPFile, strODBC, strUsername, strPassword, strDSN, strSQL, sPath As String

                strTEMPFile = AppPath & "TEMP.csv"
                strSystemFile = AppPath & "SystemXML.exe"

                If Dir(strSystemFile) <> "" Then
                    Try
                        Kill(strTEMPFile)
                    Catch e1 As System.Exception
                    End Try

                    If Parameters.db_Name = "" And Parameters.db_SQLstr = "" Then
                        Console.WriteLine("'Table Name' and 'Insert query' fields are empty both!")
                        Return 13
                    ElseIf Parameters.db_ODBCidx <= 0 Then
                        Console.WriteLine("Please select a DSN (Data Source Name)!")
                        Return 13
                    End If

                    strODBC = Replace(GetOdbcDsnName(), " ", "$@!")

                    strUsername = IIf(Parameters.db_UserName = "", "_$empty$_", Replace(Parameters.db_UserName, " ", "$@!"))
                    strPassword = IIf(Parameters.db_Password = "", "_$empty$_", Replace(Parameters.db_Password, " ", "$@!"))
                    strDSN = IIf(Parameters.db_Name = "", "_$empty$_", Replace(Parameters.db_Name, " ", "$@!"))
                    strSQL = IIf(Parameters.db_SQLstr = "", "_$empty$_", Replace(Parameters.db_SQLstr, " ", "$@!"))

                    sPath = Replace(Mid(AppPath, 1, Len(AppPath) - 1), " ", "*")

                    Shell(strSystemFile & " " _
                          & strODBC & " " _
                          & strUsername & " " _
                          & strPassword & " " _
                          & strDSN & " " _
                          & strSQL & " " _
                          & sPath, AppWinStyle.Hide, True, 1000000)

                    If Dir(strTEMPFile) = "" Then
                        Console.WriteLine(IIf(ODBCmemory, "Memory is full. Please run XML Converter again.", "You have inserted wrong ODBC info."))
                        Return 13
                    Else
                        Parameters.SourceFileName = strTEMPFile
                        Parameters.UseDbConnection = "NO"
                        Parameters.Delimited = "YES"
                        bUseDbConnection = True
                    End If
                Else
                    Console.WriteLine("Cannot run ODBC connection")
                    Return 13
                End If
            Catch ex As System.Exception
                Console.WriteLine("Cannot run ODBC connection")
                Return 13
            End Try
        End If


        If args.Length = 0 Then
            If Parameters.NeedLogo = "YES" Then Call PrintBanner()
            If Parameters.IsEmpty Then
                Returned = 13
            End If
        End If

        Dim arg As String

        If args.Length > 0 Then

            If (args(0).Chars(0) = "-" Or args(0).Chars(0) = "/") Then

                arg = args(0).Substring(1, args(0).Length - 1)
                If arg = "?" Or UCase(arg) = "HELP" Then
                    Call PrintBanner()
                    Console.WriteLine("")
                    Console.WriteLine("                      - INPUT DATA -")
                    Console.WriteLine("-s[FileName]          Source File Name with full path")
                    Console.WriteLine("-n[TableName/Number]  Source Table Name or Number, if empty - all tables")
                    Console.WriteLine("                      Default is all tables")
                    Console.WriteLine("")
                    Console.WriteLine("                      - OUTPUT DATA -")
                    Console.WriteLine("-g[TypeName]          Target Type Name [dtd, xsd, xml]     Default: xml")
                    Console.WriteLine("-t[FileName]          Target File Name with full path")
                    Console.WriteLine("")
                    Console.WriteLine("                      - MISCELLANEOUS -")
                    Console.WriteLine("-m[MethodType]        Mapping Method [e, a, r, h]          Default: e")
                    Console.WriteLine("-w[MethodType]        Writing Method [ns, ws, wd, dg]      Default: ns")
                    Console.WriteLine("-l[allowXSL]          Need XSL template                    Default: no")
                    Console.WriteLine("-h[NeedXLSheader]     Need Excel sheet column headers      Default: yes")
                    Console.WriteLine("-help                 Display this usage message           Short form: -?")
                    Console.WriteLine("-![+|-]               Enable/Disable warnings              Default: +")
                    Console.WriteLine("-r                    Show the registration form")
                    Console.WriteLine("-k                    Show the Secure Code")
                    Return 1
                End If
            End If
        End If

        If args.Length = 1 Then
            If args(0) = "-r" Then
                ShowRegForm()
                GoTo GoOutAfter
            End If
            If args(0) = "-k" Then
                ShowSecureCode()
                GoTo GoOutAfter
            End If
        End If

        Dim i As Integer, ii As Integer

        If args.Length > 0 Then
            For i = 0 To UBound(args)
                If Mid(args(i), 2, 1) = "!" Then
                    bWarnings = Mid(args(i), 3) <> "-"
                End If
                If UCase(Mid(args(i), 2, 1)) = "N" Then
                    If IsDemo Then
                        args(i) = "-n1"
                    End If
                    useSourceTableList = True
                End If
            Next i

            ii = IIf(useSourceTableList = True, 1, IIf(Parameters.SourceTblName_Num = "¤¤¤¤¤", 1, 0))

            ReDim commandArgs(args.Length - ii)

            For i = 0 To UBound(args)
                commandArgs(i) = args(i)
            Next i

            If useSourceTableList = False AndAlso Parameters.SourceTblName_Num <> "¤¤¤¤¤" Then commandArgs(args.Length) = "-n" & Parameters.SourceTblName_Num : useSourceTableList = True
        Else
            If useSourceTableList = False AndAlso Parameters.SourceTblName_Num <> "¤¤¤¤¤" Then
                ReDim commandArgs(0)
                commandArgs(0) = "-n" & Parameters.SourceTblName_Num
                useSourceTableList = True
            End If
        End If

        Try
            Kill(AppPath & "XMLConverterCMD.err")
        Catch ex As Exception

        End Try

        If Returned = 0 Then
            Thread1 = New System.Threading.Thread(AddressOf Work)
            Thread1.Priority = ThreadPriority.Normal
            Thread1.Start()
            If Parameters.NeedProgresBar = "YES" Then
                Thread2 = New System.Threading.Thread(AddressOf DisplayProcess)
                Thread2.Priority = ThreadPriority.Normal
                Thread2.IsBackground = True
                Thread2.Start()
            End If
            Thread1.Join()
        Else
            Console.WriteLine("Target file is not created")
        End If

        If Returned > 0 Then
            fileNumber = FreeFile()
            FileOpen(fileNumber, AppPath & "XMLConverterCMD.err", OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FilePut(fileNumber, ErrStr)
            FileClose(fileNumber)
        End If

        System.Environment.ExitCode = Returned

        Return Returned
GoOutAfter:
    End Function
End Module
