Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports System.Reflection
Partial Module Module1

    ''' <summary>
    ''' Converts the text file named by Parameters.SourceFileName into a table in a fresh
    ''' TEMP_XLS.mdb. It reads the whole file, splits it into lines and fields, infers a type and
    ''' width per column, creates the table and inserts every row. It returns True on success and
    ''' False on any failure, and most failures also append to ErrStr and set Returned.
    ''' </summary>
    Public Function Txt2Mdb(Optional ByVal ODBC As Boolean = False) As Boolean
        Dim strPath1, strPath2, RowStr, cDelc, Delc, NewStr, tempX, TmpNo, tmpTyp As String
        Dim Insert() As String
        Dim Rows, numFields, Numrows, sFrom, sFrom1, sSpace, T, tx, ty As Long
        Dim nD, nC, r, J, K As Integer
        Dim tmpHdr(), tmpLens() As String
        Dim tmpTyps() As String
        Dim DataArray(,) As String
        Dim TrueStr As Boolean
        ' Cancel is only ever set to False, so every jump to Endfunction4 returns False.
        Dim Cancel As Boolean
        strPath1 = Parameters.SourceFileNameTxt
        ' strPath is module-level and is also read by BuildTableDtd as the settings fileName.
        strPath = Parameters.SourceFileName

        Dim pos As Long
        ' The table name is the text file name with its last extension removed, then passed
        ' through RightFieldName.
        pos = InStrRev(strPath1, ".")
        If pos > 0 Then strPath1 = Left(strPath1, pos - 1)
        strPath1 = RightFieldName(strPath1)
        strPath2 = Parameters.SourceFileName
        ' Opening for Input and closing at once only tests that the file can be opened; a failure
        ' ends with FileNotFound.
        nD = FreeFile()
        Try
            FileOpen(nD, strPath2, OpenMode.Input)
            FileClose(nD)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & ex.Message
            Returned = ConvertStatus.FileNotFound
            Cancel = False
            GoTo Endfunction4
        End Try
        Numrows = FileLen(strPath2)
        ' An empty file returns False without touching ErrStr or Returned.
        If Numrows = 0 Then
            Console.WriteLine(strPath & " file is empty!")
            Return False
        End If
        ' Sizing the string to the file length makes FileGet read the whole file in one call.
        RowStr = New String(" "c, (FileLen(strPath2)))
        Try
            nD = FreeFile()
            FileOpen(nD, strPath2, OpenMode.Binary)
            FileGet(nD, RowStr)
            FileClose(nD)
            ' A trailing LF makes sure the LF-scanning loops below find the last line.
            If Right(RowStr, 1) <> vbLf Then RowStr = RowStr & vbLf
            ' Apostrophes and character code 146 become double quotes, so the text cannot break
            ' the single-quoted literals used in non-delimited mode. The pairs 160 followed by CR
            ' and CR followed by 7 are removed.
            cDelc = Replace(Replace(Replace(Replace(RowStr, "'", """"), Chr(146), """"), Chr(160) & vbCr, ""), vbCr & Chr(7), "")
            If Len(cDelc) > 0 Then
                ' A leading pair of codes 63 and 160 is replaced by "- ".
                If CStr(Asc(Mid(cDelc, 1, 1))) = "63" AndAlso CStr(Asc(Mid(cDelc, 2, 1))) = "160" Then
                    cDelc = "- " & Mid(cDelc, 3)
                End If
            End If
            ' Removing every CR leaves LF as the only line separator. Codes 150 and 151 become
            ' "-", 133 becomes "...", and any remaining 160 is dropped.
            RowStr = Replace(Replace(Replace(Replace(Replace(cDelc, vbCr, ""), Chr(150), "-"), Chr(133), "..."), Chr(160), ""), Chr(151), "-")
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & ex.Message
            Returned = ConvertStatus.FileNotFound
            Cancel = False
            GoTo Endfunction4
        End Try
        Rows = 0
        numFields = 1
        ReDim DataArray(0, 1)
        ' "TAB" in any case and with surrounding spaces selects the tab character. Any other value
        ' is used literally and may be several characters long.
        Delc = IIf(Trim(UCase(Parameters.DelimitedChr)) = "TAB", ControlChars.Tab, Parameters.DelimitedChr)
        If ODBC Then
            ' ODBC exports use the three-character delimiter "^|^", and nC keeps the delimiter
            ' length for stepping past it.
            Delc = "^|^"
        End If
        nC = Len(Delc)
        TrueStr = False
        Try
            If Parameters.Delimited = "YES" Then
                sFrom = 1
                ' Rows counts LF characters, so "a,b\nc,d\n" gives 2. In non-delimited mode Rows
                ' stays 0.
                Do
                    T = InStr(Mid(RowStr, sFrom), vbLf)
                    If T = 0 Then Exit Do
                    sFrom = sFrom + T
                    Rows += 1
                Loop
                If Rows > 0 Then
                    T = InStr(RowStr, vbLf)
                    ' Fields are counted on the first line only, and every later line is split
                    ' against that count.
                    cDelc = Replace(Mid(RowStr, 1, T - 1), vbLf, "")
                    sFrom = 1
                    Do
                        T = InStr(Mid(cDelc, sFrom), Delc)
                        If T = 0 Then Exit Do
                        Try
                            ' TrueStr is set when the current field's first character and the
                            ' character before the delimiter both equal the line's first
                            ' character, as with "a","b". Only the last delimiter's result
                            ' survives, and a delimiter at position 1 makes Mid throw, which gives
                            ' False.
                            TrueStr = Mid(cDelc, 1, 1) = Mid(cDelc, sFrom + T - 2, 1) And Mid(cDelc, sFrom, 1) = Mid(cDelc, 1, 1)
                        Catch ex As Exception
                            TrueStr = False
                        End Try
                        sFrom = sFrom + T
                        numFields = numFields + 1
                    Loop
                    If ODBC Then
                        ' In ODBC mode the field count equals the delimiter count.
                        numFields = numFields - 1
                    End If
                    ' for excel & other conversions
                    If numFields = 1 And Not ODBC Then
                        If UCase(Mid(strPath, Len(strPath) - 2)) = "CSV" Then Delc = ","
                        If UCase(Mid(strPath, Len(strPath) - 2)) = "TXT" Then Delc = vbTab
                        nC = 1
                        sFrom = 1
                        Do
                            T = InStr(Mid(cDelc, sFrom), Delc)
                            If T = 0 Then Exit Do
                            Try
                                TrueStr = Mid(cDelc, 1, 1) = Mid(cDelc, sFrom + T - 2, 1) And Mid(cDelc, sFrom, 1) = Mid(cDelc, 1, 1)
                            Catch ex As Exception
                                TrueStr = False
                            End Try
                            sFrom = sFrom + T
                            numFields = numFields + 1
                        Loop
                    End If
                    ' The array holds Rows + 1 by numFields + 1 cells, so a line may carry one
                    ' field more than the first line before the split fails.
                    ReDim DataArray(Rows, numFields)
                    K = 0
                    sFrom = 1
                    Do
                        T = InStr(Mid(RowStr, sFrom), vbLf)
                        If T = 0 Then Exit Do
                        cDelc = Replace(Mid(RowStr, sFrom, T - 1), vbLf, "")
                        ' Appending a delimiter when one is missing makes every field, the last
                        ' one included, end at a delimiter.
                        If Right(cDelc, nC) <> Delc Then
                            cDelc = cDelc & Delc
                        End If
                        J = 0
                        sFrom1 = 1
                        Do
                            Try
                                sSpace = InStr(Mid(cDelc, sFrom1), Delc)
                                If sSpace = 0 Then Exit Do
                                ' With TrueStr each field loses its first and last character. For
                                ' example, "ab" in quotes followed by a comma gives sSpace 5, and
                                ' Mid from start + 1 for 2 characters gives ab.
                                DataArray(K, J) = Mid(cDelc, sFrom1 + IIf(TrueStr, 1, 0), sSpace - 1 - IIf(TrueStr, 2, 0))
                                sFrom1 = sFrom1 + sSpace + nC - 1
                                J = J + 1
                            Catch ex As Exception
                                Exit Do
                            End Try
                        Loop
                        sFrom = sFrom + T
                        K = K + 1
                    Loop
                End If
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & ex.Message
            Returned = ConvertStatus.csvToTableError
            Cancel = False
            GoTo Endfunction4
        End Try

        ' Insert keeps one pre-built value list per line. tmpHdr, tmpTyps and tmpLens keep the
        ' name, type and maximum length of each column.
        ReDim Insert(Rows), tmpHdr(numFields), tmpTyps(numFields), tmpLens(numFields)

        Try
            ' A leftover database from an earlier run is deleted, ignoring failures, and then
            ' AccessXML.dll is copied over the same name and opened as the Jet database.
            Dim fi As New System.IO.FileInfo(AppPath & "TEMP_XLS.mdb")
            If fi.Exists Then
                Try
                    Kill(AppPath & "TEMP_XLS.mdb")
                Catch
                End Try
            End If
            Dim fe As New System.IO.FileInfo(AppPath & "AccessXML.dll")
            If Not fe.Exists Then
                Console.WriteLine("The 'AccessXML.dll' library does not exist!")
                ErrStr &= vbLf & "The 'AccessXML.dll' library does not exist!"
                Returned = ConvertStatus.FileNotFound
                Cancel = False
                GoTo Endfunction4
            Else
                fe.CopyTo(AppPath & "TEMP_XLS.mdb", True)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & ex.Message
            Returned = ConvertStatus.FileNotFound
            Cancel = False
            GoTo Endfunction4
        End Try
        Dim strCnn As String
        Try
            strCnn = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                            "Data Source=" & AppPath & "TEMP_XLS.mdb"

            Dim cn As OleDbConnection
            Dim cm As OleDbCommand

            cn = New OleDbConnection(strCnn)
            cn.Open()

            NewStr = ("Create table " & strPath1 & " (")

            ' Non-delimited text becomes a single Text(255) column named like the table.
            If Parameters.Delimited = "NO" And Not ODBC Then
                NewStr = NewStr & (strPath1 & " Text(255)")
            Else
                ' Rows is a Long, and any non-zero count is True under Option Strict Off.
                If Rows Then
                    If Not allowHdr Then
                        For J = 0 To numFields - 1
                            tmpHdr(J) = "F" & J + 1
                        Next
                    End If
                    For r = 1 To Rows
                        For J = 0 To numFields - 1
                            Try
                                TmpNo = DataArray(r - 1, J)
                                ' Codes 146 and 180 become apostrophes and 150 becomes a hyphen.
                                ' Then each apostrophe gets code 29 before it and each double
                                ' quote becomes code 28 plus an apostrophe, so no double quote is
                                ' left inside the double-quoted literal built below.
                                TmpNo = Replace(Replace(Replace(TmpNo, Chr(146), "'"), Chr(180), "'"), Chr(150), "-")
                                TmpNo = Replace(TmpNo, "'", Chr(29) & "'")
                                TmpNo = Replace(TmpNo, """", Chr(28) & "'")
                                ' A trailing midnight time is removed only when text precedes it,
                                ' since InStr must exceed 1.
                                If InStr(TmpNo, "12:00:00 AM") > 1 Then
                                    TmpNo = Trim(Replace(TmpNo, "12:00:00 AM", ""))
                                End If
                            Catch ex As Exception
                                TmpNo = ""
                            End Try

                            If r = 1 And allowHdr Then
                                If TmpNo = "" Then
                                    tmpHdr(J) = "F" & J + 1
                                Else
                                    tmpHdr(J) = RightFieldName(TmpNo.ToString())
                                    ' A header equal to any other column's header gets its own
                                    ' position appended, so a second "Name" column (J = 1) becomes
                                    ' "Name_F2". Headers of later columns are not yet set when
                                    ' this runs.
                                    For T = 0 To numFields - 1
                                        If Not T = J And tmpHdr(T) = tmpHdr(J) Then
                                            tmpHdr(J) = tmpHdr(J) & "_F" & J + 1
                                            Exit For
                                        End If
                                    Next
                                End If

                            Else
                                If TmpNo <> "" Then
                                    ' The first non-empty value sets the type: Date if CDate
                                    ' accepts it, else Long if CLng does, else Text. A later value
                                    ' that fails the current type's conversion demotes the column
                                    ' to Text, which never changes back.
                                    If tmpTyps(J) = "" Then
                                        Try
                                            Dim datavalue As Date
                                            datavalue = CDate(TmpNo)
                                            tmpTyps(J) = "Date"
                                        Catch
                                            Try
                                                Dim datavalue As Double
                                                datavalue = CLng(TmpNo)
                                                tmpTyps(J) = "Long"
                                            Catch
                                                tmpTyps(J) = "Text"
                                            End Try
                                        End Try
                                    Else
                                        Try
                                            If tmpTyps(J) = "Long" Then
                                                Dim datavalue As Double = CLng(TmpNo)
                                            ElseIf tmpTyps(J) = "Date" Then
                                                Dim datavalue As Date = CDate(TmpNo)
                                            Else
                                                Dim datavalue As String = TmpNo.ToString()
                                            End If
                                        Catch
                                            tmpTyps(J) = "Text"
                                        End Try
                                    End If

                                ElseIf tmpTyps(J) = "" Then
                                    tmpTyps(J) = "Text"
                                End If
                                ' Lengths come from data rows only, because the header row never
                                ' reaches this branch.
                                If Len(TmpNo) > CInt(tmpLens(J)) Then tmpLens(J) = Len(TmpNo)
                                TmpNo = """" & TmpNo & """, "
                                If TmpNo = """"", " Then TmpNo = "Null, "
                                ' Each value is stored behind the five-character marker as a
                                ' quoted literal followed by ", ", or as "Null, " when empty. A
                                ' row a,empty therefore becomes marker "a", marker Null, .
                                Insert(r - 1) = Insert(r - 1) & "$^´@%" & TmpNo
                            End If
                        Next
                    Next
                End If
                For J = 0 To numFields - 1
                    tempX = tmpHdr(J)
                    ' A zero width becomes 1. Long columns are created as Double, Text columns as
                    ' Text(width), and any width over 255 as Memo regardless of type.
                    tmpLens(J) = CStr(IIf(CInt(tmpLens(J)) = 0, "1", tmpLens(J)))
                    If tmpTyps(J) = "Long" Then
                        tmpTyp = "Double"
                    ElseIf tmpTyps(J) = "Text" Then
                        tmpTyp = "Text(" & Trim(tmpLens(J)) & ")"
                    Else
                        tmpTyp = tmpTyps(J)
                    End If
                    If CInt(tmpLens(J)) > 255 Then
                        tmpTyp = "Memo"
                    End If
                    NewStr = NewStr & tempX & " " & tmpTyp & IIf(J = numFields - 1, "", ", ")
                Next

            End If
            NewStr = NewStr & ")"
            Try
                cm = New OleDbCommand(NewStr, cn)
                cm.ExecuteNonQuery()
                cm.Cancel()
            Catch exx As OleDbException
                Try
                    bNeedRevised = True
                    strPath1 = strPath1 & "_"
                    NewStr = ("Create table " & strPath1 & " (")
                    For J = 0 To numFields - 1
                        tempX = tmpHdr(J) & IIf(tmpHdr(J).ToString().Length < 57, "_fielD_", "")
                        tmpLens(J) = CStr(IIf(CInt(tmpLens(J)) = 0, "1", tmpLens(J)))
                        If tmpTyps(J) = "Long" Then
                            tmpTyp = "Double"
                        ElseIf tmpTyps(J) = "Text" Then
                            tmpTyp = "Text(" & Trim(tmpLens(J)) & ")"
                        Else
                            tmpTyp = tmpTyps(J)
                        End If
                        If CInt(tmpLens(J)) > 255 Then
                            tmpTyp = "Memo"
                        End If
                        NewStr = NewStr & tempX & " " & tmpTyp & IIf(J = numFields - 1, ")", ", ")
                    Next


                    cm = New OleDbCommand(NewStr, cn)
                    cm.ExecuteNonQuery()
                    cm.Cancel()
                Catch ex As Exception
                    cn.Close()
                    Console.WriteLine(ex.Message)
                    Cancel = False
                    GoTo Endfunction4
                End Try
            Catch ex As Exception
                cn.Close()
                Console.WriteLine(ex.Message)
                ErrStr = ErrStr & vbLf & ex.Message
                Returned = ConvertStatus.csvToTableError
                Cancel = False
                GoTo Endfunction4
            End Try

            If Parameters.Delimited = "NO" And Not ODBC Then
                sFrom = 1
                Do
                    T = InStr(Mid(RowStr, sFrom), vbLf)
                    ' The loop stops at the last LF, when only that character remains past sFrom.
                    If T = 0 OrElse sFrom + 1 > Len(RowStr) Then Exit Do
                    cDelc = Replace(Mid(RowStr, sFrom, T - 1), vbLf, "")
                    tx = Len(cDelc)
                    ' A line no longer than WordWdth is inserted as one row; longer lines are
                    ' wrapped below.
                    If tx <= Parameters.WordWdth Then
                        NewStr = "Insert into " & strPath1 & " values ('" & cDelc & "')"
                        Try
                            cm = New OleDbCommand(NewStr, cn)
                            cm.ExecuteNonQuery()
                            cm.Cancel()
                        Catch ex As Exception
                            cn.Close()
                            Console.WriteLine(ex.Message)
                            ErrStr = ErrStr & vbLf & ex.Message
                            Cancel = False
                            GoTo Endfunction4
                        End Try
                        GoTo NextRow
                    End If
                    sFrom1 = 1
                    ty = Parameters.WordWdth
                    Do
                        If sFrom1 > tx Then Exit Do
                        ty = Parameters.WordWdth
                        ' A chunk that ends in a space or is followed by one is kept whole.
                        ' Otherwise it is cut after its last space, unless that space is missing
                        ' or lies before half of WordWdth. With WordWdth 10, "hello world again"
                        ' gives "hello " first, since the last space of "hello worl" sits at
                        ' position 6.
                        If Not (Right(Mid(cDelc, sFrom1, ty), 1) = " " Or Mid(cDelc, sFrom1 + ty, 1) = " ") Then
                            ty = InStrRev(Mid(cDelc, sFrom1, ty), " ")
                            If ty = 0 Or ty < CInt(Parameters.WordWdth / 2) Then ty = Parameters.WordWdth
                        End If
                        NewStr = "Insert into " & strPath1 & " values ('" & Mid(cDelc, sFrom1, ty) & "')"
                        Try
                            cm = New OleDbCommand(NewStr, cn)
                            cm.ExecuteNonQuery()
                            cm.Cancel()
                        Catch ex As Exception
                            cn.Close()
                            Console.WriteLine(ex.Message)
                            ErrStr = ErrStr & vbLf & ex.Message
                            Cancel = False
                            GoTo Endfunction4
                        End Try
                        sFrom1 = sFrom1 + ty
                    Loop
NextRow:
                    sFrom = sFrom + T
                Loop

            Else
                If Rows Then
                    ' When there is a header row, row 1 is skipped.
                    For J = CInt(IIf(allowHdr, 2, 1)) To Rows
                        NewStr = "Insert into " & strPath1 & " values ("
                        For T = 1 To numFields
                            ' After each trim the marker is at position 1, and searching from
                            ' position 5 skips it, so tx finds the next marker. From marker "a",
                            ' marker Null, the loop yields "a", and then Null, .
                            ty = InStr(Insert(J - 1), "$^´@%")
                            If ty = 0 Then Exit For
                            tx = InStr(5, Insert(J - 1), "$^´@%")
                            If tx = 0 Then tx = Len(Insert(J - 1)) + 1
                            TmpNo = Mid(Insert(J - 1), ty + 5, tx - ty - 5)
                            Insert(J - 1) = Mid(Insert(J - 1), tx)
                            NewStr = NewStr & TmpNo
                        Next
                        ' Dropping the final ", " closes the value list.
                        NewStr = Mid(NewStr, 1, Len(NewStr) - 2) & ")"
                        Try
                            cm = New OleDbCommand(NewStr, cn)
                            cm.ExecuteNonQuery()
                            cm.Cancel()
                        Catch ex As Exception
                            cn.Close()
                            Console.WriteLine(ex.Message)
                            ErrStr = ErrStr & vbLf & ex.Message
                            Returned = ConvertStatus.csvToTableError
                            Cancel = False
                            GoTo Endfunction4
                        End Try
                    Next
                End If
            End If
            cn.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & ex.Message
            Returned = ConvertStatus.FileNotFound
            Cancel = False
            GoTo Endfunction4
        End Try

        Return True
' Every failure path jumps here and returns Cancel, which is always False.
Endfunction4:
        Return Cancel

    End Function

End Module
