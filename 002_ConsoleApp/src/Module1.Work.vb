' Reads the command-line switches into the shared Parameters object, resolves the source table by
' number or by bracketed name, works out the target file name and the list of source tables, and
' then calls Process to write a DTD, XSD or XML target. Every failure follows one pattern: a
' message is appended to ErrStr, a numeric code is stored in Returned, StopThread is usually set,
' and the method returns at once. Console messages appear only when bWarnings is on.
' DisplayProcess is a progress display that polls Returned, StopThread and progressLabel. Work
' must finish parsing and fill tblNames and iAllLast before it calls Process, which is its last
' step.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.IO.StringReader
Imports System.IO.StringWriter
Imports System.Xml
Imports System.Xml.XPath.XPathNavigator
Imports System.Xml.XPath.XPathExpression
Imports System.Xml.XPath.XPathNodeIterator



Partial Module Module1

    ''' <summary>
    ''' Shared settings object that Work fills from the switches and then reads again to derive
    ''' flags, the target name and the table list; Process reads it as well.
    ''' </summary>
    Public Parameters As Common.ParamClass 

    ''' <summary>
    ''' Runs in two guarded phases, parsing the arguments and then preparing and exporting; each
    ''' phase turns an unexpected exception into error code 13.
    ''' </summary>
    Sub Work()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim tbl As String
        Dim conx As OleDbConnection
        Dim dt1 As DataTable
        Dim dr As DataRow
        Dim conx2 As OleDbConnection

        Try
            ' With no arguments the loop is skipped, so the values already in Parameters are used,
            ' and the derived flags after the loop are still computed.
            If commandArgs IsNot Nothing AndAlso commandArgs.Length > 0 Then
                For i = 0 To commandArgs.Length - 1
                    ' A switch is any argument starting with "-" or "/", and its second character
                    ' picks the case after UCase, so "-s" and "/S" are handled alike.
                    If commandArgs(i)(0) = "-" Or commandArgs(i)(0) = "/" Then
                        Select Case UCase(commandArgs(i)(1))
                            Case "S"
                                ' ErFlag is cleared before the assignment and checked after it,
                                ' with nothing else in between, so error 2 is raised only if the
                                ' assignment itself sets ErFlag.
                                ErFlag = False
                                ' Unlike the other switches, this one needs at least one character
                                ' after the letter; a bare "-s" keeps the SourceFileName already
                                ' set and fails with code 1 only if that is empty.
                                If commandArgs(i).Length > 2 Then
                                    Parameters.SourceFileName = commandArgs(i).Substring(2, commandArgs(i).Length - 2)
                                Else
                                    If Parameters.SourceFileName.Length = 0 Then
                                        If bWarnings Then Console.WriteLine("error 1: Empty parameter SourceFileName")
                                        ErrStr += vbLf & "Empty parameter SourceFileName"
                                        Returned = 1
                                        Exit Sub
                                    End If
                                End If
                                If ErFlag Then
                                    If bWarnings Then Console.WriteLine("error 2: Source File doesnt exist. Please check input filename (-s option)")
                                    ErrStr += vbLf & "Source File doesnt exist. Please check input filename (-s option)"
                                    Returned = 2
                                    Exit Sub
                                End If
                            Case "N"
                                ' In demo mode, and for DOC, TXT or CSV sources, the argument is
                                ' rewritten to "-n1", so the first table is always chosen whatever
                                ' the user typed.
                                If IsDemo Then commandArgs(i) = "-n1"
                                If Parameters.SourceTypeName = "DOC" OrElse Parameters.SourceTypeName = "TXT" OrElse Parameters.SourceTypeName = "CSV" Then commandArgs(i) = "-n1"
                                ' The table selector is the text after the letter, e.g. "-n3"
                                ' gives "3" and "-n[My" gives "[My".
                                If commandArgs(i).Length >= 2 Then
                                    tbl = commandArgs(i).Substring(2, commandArgs(i).Length - 2)
                                Else
                                    If Parameters.SourceTblName_Num.Length = 0 Then
                                        If bWarnings Then Console.WriteLine("error 4: Empty parameter Source Table Name or Number")
                                        ErrStr += vbLf & "Empty parameter Source Table Name or Number"
                                        Returned = 4
                                        StopThread = True
                                        Exit Sub
                                    End If
                                End If
                                Try
                                    Try
                                        ' CInt decides how the selector is read: a number picks a
                                        ' table by position, while a failed conversion jumps to
                                        ' the Catch below, which treats the text as a table name.
                                        j = CInt(tbl)
                                        ' If ConnectionString returns an empty string and has
                                        ' already set an error code, the method leaves with that
                                        ' code in place.
                                        SourceConnectionString = ConnectionString()
                                        If SourceConnectionString = "" And Returned > 0 Then Exit Sub
                                        conx2 = New OleDbConnection(SourceConnectionString)
                                        conx2.Open()
                                        ' The fourth restriction value limits the schema rows to
                                        ' objects of type "TABLE", so views and system tables are
                                        ' not counted.
                                        dt1 = conx2.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                                        tbl = ""
                                        For Each dr In dt1.Rows
                                            ' Positions are 1-based, because k counts the rows
                                            ' already skipped. For "-n2" the first row gives k = 0
                                            ' with no match, so k becomes 1, and the second row
                                            ' matches j = k + 1 and supplies its TABLE_NAME.
                                            If j = k + 1 Then
                                                tbl = dr("TABLE_NAME")
                                                Exit For
                                            End If
                                            k = k + 1
                                        Next
                                        conx2.Close()
                                        ' A number larger than the table count leaves tbl empty,
                                        ' and that is reported as error 3.
                                        If tbl = "" Then
                                            Console.WriteLine("error 3: Source Table doesnt exist")
                                            ErrStr += vbLf & "Source Table doesnt exist"
                                            Returned = 3
                                            StopThread = True
                                            Exit Sub
                                        End If
                                        Parameters.SourceTblName_Num = tbl
                                    Catch ex As Exception
                                        ' Any exception in the block above, not only a failed
                                        ' CInt, lands here with tbl as it last stood. A leading
                                        ' "[" marks a name that may contain spaces.
                                        If Mid(tbl, 1, 1) = "[" Then
                                            tbl = Mid(tbl, 2)
                                            If Mid(tbl, tbl.Length) = "]" Then
                                                tbl = Mid(tbl, 1, tbl.Length - 1)
                                            Else
                                                ' When the closing "]" is not in the same argument,
                                                ' later arguments are joined with single spaces up
                                                ' to the one holding "]". For example, "-n[Sales",
                                                ' "Q1]" gives "Sales Q1". If no later word holds
                                                ' "]", k ends past the last index, so parsing stops.
                                                For k = i + 1 To commandArgs.Length - 1
                                                    If commandArgs(k)(0) = "-" Or commandArgs(k)(0) = "/" Then k = k - 1 : Exit For
                                                    If InStr(commandArgs(k), "]") > 0 Then
                                                        tbl = tbl & " " & commandArgs(k).Substring(0, InStr(commandArgs(k), "]") - 1)
                                                        Exit For
                                                    Else
                                                        tbl = tbl & " " & commandArgs(k)
                                                    End If
                                                Next
                                                ' Moving i keeps the outer loop from reading the
                                                ' joined words again as switches; a switch that
                                                ' ends them is read next.
                                                i = k
                                            End If
                                        End If
                                        ' The name is stored with its brackets removed and is not
                                        ' checked against the source here.
                                        Parameters.SourceTblName_Num = tbl
                                    End Try
                                Catch ex As Exception
                                    ' Reached only if the name handling in the inner Catch throws;
                                    ' the message of that exception is kept in ErrStr under code
                                    ' 3.
                                    If bWarnings Then
                                        Console.WriteLine("error 3: Source Table doesnt exist")
                                        Console.WriteLine(ex.Message)
                                    End If
                                    ErrStr += vbLf & ex.Message
                                    Returned = 3
                                    StopThread = True
                                    Exit Sub
                                End Try

                            ' The target type is taken verbatim after the letter, e.g. "-gxml"
                            ' gives "xml". Because the test is ">= 2", a bare "-g" stores an empty
                            ' value rather than falling back to the current one.
                            Case "G"
                                ErFlag = False
                                If commandArgs(i).Length >= 2 Then
                                    Parameters.TargetTypeName = commandArgs(i).Substring(2, commandArgs(i).Length - 2)
                                Else
                                    If Parameters.TargetTypeName.Length = 0 Then
                                        If bWarnings Then Console.WriteLine("error 1: Empty parameter Target Type Name")
                                        ErrStr += vbLf & "Empty parameter Target Type Name"
                                        Returned = 1
                                        StopThread = True
                                        Exit Sub
                                    End If
                                End If
                                If ErFlag Then
                                    If bWarnings Then Console.WriteLine("error 1: unappropriate Target Type Name")
                                    ErrStr += vbLf & "unappropriate Target Type Name"
                                    Returned = 1
                                    StopThread = True
                                    Exit Sub
                                End If

                            ' Same pattern as the target type: "-tout.xml" gives "out.xml", and
                            ' ErFlag afterwards yields code 5.
                            Case "T"
                                ErFlag = False
                                If commandArgs(i).Length >= 2 Then
                                    Parameters.TargetFileName = commandArgs(i).Substring(2, commandArgs(i).Length - 2)
                                Else
                                    If Parameters.TargetFileName.Length = 0 Then
                                        If bWarnings Then Console.WriteLine("error 4: Empty parameter TargetFileName")
                                        ErrStr += vbLf & "Empty parameter TargetFileName"
                                        Returned = 4
                                        StopThread = True
                                        Exit Sub
                                    End If
                                End If
                                If ErFlag Then
                                    If bWarnings Then Console.WriteLine("error 5: TargetFileName directory doesnt exist")
                                    ErrStr += vbLf & "TargetFileName directory doesnt exist"
                                    Returned = 5
                                    StopThread = True
                                    Exit Sub
                                End If

                            ' The mapping method string is stored as typed. Later, "R" or "H",
                            ' compared without regard to case, turns off the XSL template.
                            Case "M"
                                ErFlag = False
                                If commandArgs(i).Length >= 2 Then
                                    Parameters.MappingMethod = commandArgs(i).Substring(2, commandArgs(i).Length - 2)
                                Else
                                    If Parameters.MappingMethod.Length = 0 Then
                                        If bWarnings Then Console.WriteLine("error 1: Empty parameter MappingMethod")
                                        ErrStr += vbLf & "Empty parameter MappingMethod"
                                        Returned = 1
                                        StopThread = True
                                        Exit Sub
                                    End If
                                End If
                                If ErFlag Then
                                    If bWarnings Then Console.WriteLine("error 1: unappropriate MappingMethod")
                                    ErrStr += vbLf & "unappropriate MappingMethod"
                                    Returned = 1
                                    StopThread = True
                                    Exit Sub
                                End If

                            ' The writing method is stored as typed. Later, "NS" or "WS" keeps the
                            ' template possible and "WD" or "DG" turns it off.
                            Case "W"
                                ErFlag = False
                                If commandArgs(i).Length >= 2 Then
                                    Parameters.WritingMethod = commandArgs(i).Substring(2, commandArgs(i).Length - 2)
                                Else
                                    If Parameters.WritingMethod.Length = 0 Then
                                        If bWarnings Then Console.WriteLine("error 4: Empty parameter WritingMethod")
                                        ErrStr += vbLf & "Empty parameter WritingMethod"
                                        Returned = 4
                                        StopThread = True
                                        Exit Sub
                                    End If
                                End If
                                If ErFlag Then
                                    If bWarnings Then Console.WriteLine("error 1: unappropriate WritingMethod")
                                    ErrStr += vbLf & "unappropriate WritingMethod"
                                    Returned = 1
                                    StopThread = True
                                    Exit Sub
                                End If

                            ' Only the exact value "YES" counts as a request for a template in the
                            ' derivation after the loop.
                            Case "L"
                                ErFlag = False
                                If commandArgs(i).Length >= 2 Then
                                    Parameters.NeedXSLtemplate = commandArgs(i).Substring(2, commandArgs(i).Length - 2)
                                Else
                                    If Parameters.NeedXSLtemplate.Length = 0 Then
                                        If bWarnings Then Console.WriteLine("error 1: Empty parameter NeedXSLtemplate")
                                        ErrStr += vbLf & "Empty parameter NeedXSLtemplate"
                                        Returned = 1
                                        StopThread = True
                                        Exit Sub
                                    End If
                                End If
                                If ErFlag Then
                                    If bWarnings Then Console.WriteLine("error 1: unappropriate NeedXSLtemplate")
                                    ErrStr += vbLf & "unappropriate NeedXSLtemplate"
                                    Returned = 1
                                    StopThread = True
                                    Exit Sub
                                End If

                            ' Only the exact value "YES" sets allowHdr after the loop.
                            Case "H"
                                ErFlag = False
                                If commandArgs(i).Length >= 2 Then
                                    Parameters.NeedXLSheader = commandArgs(i).Substring(2, commandArgs(i).Length - 2)
                                Else
                                    If Parameters.NeedXLSheader.Length = 0 Then
                                        If bWarnings Then Console.WriteLine("error 1: Empty parameter NeedXLSheader")
                                        ErrStr += vbLf & "Empty parameter NeedXLSheader"
                                        Returned = 1
                                        StopThread = True
                                        Exit Sub
                                    End If
                                End If
                                If ErFlag Then
                                    If bWarnings Then Console.WriteLine("error 1: unappropriate NeedXLSheader")
                                    ErrStr += vbLf & "unappropriate NeedXLSheader"
                                    Returned = 1
                                    StopThread = True
                                    Exit Sub
                                End If

                            ' "-!" is accepted and does nothing.
                            Case "!"

                            ' Any other letter stops parsing with code 1, and the remaining
                            ' arguments are not read.
                            Case Else
                                If bWarnings Then Console.WriteLine("error 1: argument begins with unappropriate character: " & commandArgs(i)(1))
                                ErrStr += vbLf & "argument begins with unappropriate character"
                                Returned = 1
                                StopThread = True
                                Exit Sub
                        End Select
                    Else
                        ' A bare word in first position is reported as a missing -s, and in any
                        ' later position as a malformed switch; both give code 1.
                        If i = 0 Then
                            If bWarnings Then Console.WriteLine("error 1: Mandatory input paramter -s for [SourceFileName] is missing")
                            ErrStr += vbLf & "Mandatory input paramter -s for [SourceFileName] is missing"
                        Else
                            If bWarnings Then Console.WriteLine("error 1: argument " & commandArgs(i) & " should begin with '-' character and some prefix")
                            ErrStr += vbLf & "argument " & commandArgs(i) & " should begin with '-' character and some prefix"
                        End If
                        Returned = 1
                        StopThread = True
                        Exit Sub
                    End If
                Next
            End If

            ' These derived values are computed only when parsing ends without an early return.
            allowHdr = Parameters.NeedXLSheader = "YES"
            ' The template request survives only when all three conditions hold, e.g. "YES" with
            ' "xml" and "WS" stays "YES", but the same request with "dtd" becomes "NO".
            Parameters.NeedXSLtemplate = IIf(Parameters.NeedXSLtemplate = "YES" And Parameters.TargetTypeName = "xml" And (Parameters.WritingMethod = "NS" Or Parameters.WritingMethod = "WS"), "YES", "NO")
            If Parameters.Scenario = "YES" Then Parameters.EmptyTags = "YES"

        Catch ex As Exception
            ' This also catches index errors from reading characters of an argument that is too
            ' short, such as a lone "-" or an empty argument, and reports them as code 13 together
            ' with the exception message.
            If bWarnings Then
                Console.WriteLine("error 13: Target File is not created")
                Console.WriteLine(ex.Message)
            End If
            ErrStr += vbLf & ex.Message
            Returned = 13
            StopThread = True
            Exit Sub
        End Try


        Try

            ' A target name is made up only when no -t switch supplied one.
            If Parameters.TargetFileName = "" Then
                If Parameters.UseDbConnection = "YES" Or bUseDbConnection Then
                    ' For a database source the target name is the database name plus the
                    ' lower-cased type, e.g. db_Name "stock" with "XML" gives "stock.xml".
                    Parameters.TargetFileName = Parameters.db_Name & "." & LCase(Parameters.TargetTypeName)
                Else
                    ' The source name's extension is replaced with the target type, e.g.
                    ' "book.xlsx" with xml gives "book.xml".
                    Parameters.TargetFileName = Mid(Trim(Parameters.SourceFileName), 1, InStrRev(Trim(Parameters.SourceFileName), ".")) & LCase(Parameters.TargetTypeName)
                End If
            End If

            ' These writing and mapping methods turn the template off even after the derivation
            ' above allowed it.
            If UCase(Parameters.WritingMethod) = "WD" OrElse UCase(Parameters.WritingMethod) = "DG" OrElse UCase(Parameters.MappingMethod) = "R" OrElse UCase(Parameters.MappingMethod) = "H" Then
                Parameters.NeedXSLtemplate = "NO"
            End If

            ' Unless a source table list is in use, the tables to export are read from the OLE DB
            ' schema of the source.
            If Not useSourceTableList Then
                Parameters.SetTransX = "NO"
                ' For XLS sources with FastXls, SheetsList supplies the sheet count that is used
                ' below to filter the schema rows.
                If Parameters.SourceTypeName = "XLS" And Parameters.FastXls = "YES" Then SheetsCount = SheetsList()

                TargetFileName_ = Parameters.TargetFileName
                bAll = True

                SourceConnectionString = ConnectionString()
                conx = New OleDbConnection(SourceConnectionString)
                conx.Open()

                dt1 = conx.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                ' The slot count comes from the schema row count, or from SheetsCount when that is
                ' nonzero, and is added to the current value of iAllLast.
                If SheetsCount = 0 Then
                    For Each dr In dt1.Rows
                        iAllLast = iAllLast + 1
                    Next
                Else
                    iAllLast = SheetsCount
                End If

                ' The array is sized as an upper bound and may hold more slots than the names kept
                ' below.
                ReDim tblNames(iAllLast - 1)

                Dim ind As Integer
                Dim str() As String
                Dim str1 As String
                Dim str2 As String

                iAll = 0
                ReDim str(iAllLast - 1)
                j = 0

                For Each dr In dt1.Rows
                    str2 = dr("TABLE_NAME")
                    str1 = str2
                    ' i = 0 means keep the row. Sources that are not XLS with FastXls keep every
                    ' table.
                    i = 0
                    If Parameters.SourceTypeName = "XLS" And Parameters.FastXls = "YES" Then
                        ' A row is kept only if, once its surrounding quotes and trailing "$" are
                        ' removed, it equals some sheet name. For example, "'Sales$'" becomes
                        ' "Sales$" and then "Sales", which matches a sheet named "Sales".
                        If SheetsCount > 0 Then
                            i = 1
                            For ind = 0 To SheetsCount - 1
                                If i = 1 Then
                                    If InStr(str1, "'") = 1 And InStrRev(str1, "'") = Len(str1) Then str1 = Mid(str1, 2, Len(str1) - 2)
                                    If InStrRev(str1, "$") = Len(str1) Then str1 = Mid(str1, 1, Len(str1) - 1)
                                    If Trim(str1) = arrSheetsList(ind) Then i = 0
                                End If
                            Next
                        Else
                            ' Without a sheet list, a name is dropped only when text other than a
                            ' closing quote follows its last "$". For example, "Sheet1$" and "'My
                            ' Sheet$'" are kept, while "Sheet1$A1:B5" is dropped, and names with
                            ' no "$" are kept.
                            i = InStrRev(str1, "$")
                            If i > 0 Then
                                If Mid(str1, i) = "$" Or Mid(str1, i) = "$'" Then
                                    i = 0
                                End If
                            End If
                        End If
                    End If
                    If i = 0 Then
                        tblNames(j) = dr("TABLE_NAME")
                        j = j + 1
                    End If
                Next
                ' From here on, iAllLast is the number of names actually stored, which may be
                ' smaller than the array size.
                iAllLast = j
                conx.Close()
            Else
                ' In list mode the array gets two slots, but only the first is used, holding the
                ' table chosen with -n.
                ReDim tblNames(1)
                tblNames(0) = Parameters.SourceTblName_Num
                iAllLast = 1
            End If

            ' When Process fails without leaving an error code, a missing target file turns into
            ' code 13, and an earlier code is kept as it is.
            If Not Process() Then
                Dim fi As FileInfo
                fi = New FileInfo(Parameters.TargetFileName)
                If Not fi.Exists And Returned = 0 Then
                    If bWarnings Then Console.WriteLine("error 13: Target file is not created")
                    ErrStr += vbLf & "Target file is not created"
                    Returned = 13
                End If
                StopThread = True
                Exit Sub
            End If

        Catch ex As Exception
            ' Exceptions from connecting, reading the schema or exporting all end here as code 13
            ' with the exception message.
            If bWarnings Then
                Console.WriteLine("error 13: Target File is not created")
                Console.WriteLine(ex.Message)
            End If
            ErrStr += vbLf & ex.Message
            Returned = 13
            StopThread = True
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Draws progress on the console until Returned is nonzero or StopThread is set. Each pass
    ''' waits half a second by polling Timer in a busy loop, or less where Timer (seconds since
    ''' midnight) starts again from 0.
    ''' </summary>
    Public Sub DisplayProcess()
        Dim str As String
        Dim t2, t1 As Double
        Dim ns As String

        ' str holds the label currently shown, so the label is printed again only when
        ' progressLabel changes.
        str = ""
        While Returned = 0
            If StopThread Then
                Console.WriteLine("")
                Exit Sub
            End If
            t1 = Timer
            t2 = t1 + 0.5
            ' The second condition ends the wait early if Timer has started again from zero at
            ' midnight.
            Do Until Timer >= t2 Or Timer < t1
            Loop
            ' A new label closes the previous line with "OK" and starts a new line; for the first
            ' label, str is empty, so only a blank line is written before it.
            If str <> progressLabel Then
                ns = ""
                If str <> "" Then
                    ns = "OK"
                    ' When more than 50 columns of the line are still free, "OK" is padded on the
                    ' left to "........OK" so that it stands apart from a short run of dots.
                    If dotCount > 50 Then ns = ns.PadLeft(10, "."c)
                End If
                Console.WriteLine(ns)
                Console.Write(progressLabel)
                str = progressLabel
                ' dotCount is the space left on a 70-column line, e.g. a 20-character label leaves
                ' room for 50 dots.
                dotCount = 70 - str.Length
            End If
            ' Once the line is full, a final dot ends it, and the count starts again at 70.
            If dotCount = 0 Then
                dotCount = 70
                Console.WriteLine(".")
            End If
            Console.Write(".")
            dotCount = dotCount - 1
        End While
    End Sub

    ''' <summary>
    ''' Writes the target through the exporter chosen by TargetTypeName and then prints the elapsed
    ''' time. It returns False if the exporter fails, if an exception is caught, or if there is
    ''' neither a source file nor a database connection.
    ''' </summary>
    Public Function Process() As Boolean
        Dim sec As Integer
        Dim min As Integer
        Dim mes As String

        ' With no source file name and UseDbConnection set to "NO", nothing can be read, so False
        ' is returned without setting an error code.
        If Parameters.SourceFileName = "" And Parameters.UseDbConnection = "NO" Then
            Return False
        End If
        Try

            ' A type matching none of the three cases writes nothing here, yet still reaches the
            ' timing code and returns True.
            Select Case Parameters.TargetTypeName
                Case "dtd"
                    If ToDtd() Then

                    Else
                        Return False
                    End If
                Case "xsd"
                    If ToXsd() Then

                    Else
                        Return False
                    End If
                Case "xml"
                    If ExportXmlToFile() Then
                        If Parameters.NeedXSLtemplate = "YES" Then
                            ' The stylesheet name is made by replacing ".xml" in the target path,
                            ' e.g. "book.xml" gives "book.xsl".
                            If GenerateXslFile(Replace(Parameters.TargetFileName, ".xml", ".xsl")) Then
                                ' The XML file is wrapped only after its stylesheet has been
                                ' generated successfully.
                                WrapWorksheetXml(Parameters.TargetFileName)
                            End If
                        End If
                    Else
                        Return False
                    End If
            End Select
        Catch ex As Exception
            ' An exception from any exporter is reported as code 13, but unlike in Work,
            ' StopThread is not set here.
            If bWarnings Then
                Console.WriteLine("error 13: Target File is not created")
                Console.WriteLine(ex.Message)
            End If
            ErrStr += vbLf & ex.Message
            Returned = 13
            Return False
        End Try

        endTime = Timer
        mes = ""
        ' The seconds are stored as an Integer and split into minutes only above 60. For example,
        ' 135 seconds gives "2 min. 15 sec.", while exactly 60 stays "60 sec.".
        sec = endTime - startTime
        If sec > 60 Then
            min = Int(sec / 60)
            sec = sec - min * 60
            mes = min & " min. "
        End If
        ' The timing is printed only when the progress bar is enabled, which continues the line of
        ' the progress display.
        If Parameters.NeedProgresBar = "YES" Then
            Console.Write("OK (" & mes & sec & " sec.)")
        End If
        Return True
    End Function

End Module
