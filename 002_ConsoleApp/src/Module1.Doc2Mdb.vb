Option Strict Off
Option Explicit On 

Imports System.Xml.XPath
Imports System.IO
Imports System.Data.OleDb

Partial Module Module1

    '-------------------------------------------------------------------------------
    '#Desc: converts a MS-DOC file(*.doc) to a table in TEMP_XLS.mdb (overwrites existing one without warning!)
    'Params: - none
    'Rets:   - [true] on success
    '         ![true] on failure
    '-------------------------------------------------------------------------------
    Public Function Doc2Mdb() As Boolean
        Dim TextField As String
        Dim FilePos As Long, i As Integer, Str1 As Long, FileTmp As Long, TmpPos As Long, RetStr As String
        Dim LinePos As Long, CutLen As Long
        Dim strBrakets As String, StrFldVal As String

        ' TextField begins as the source file's name. It loses its extension and passes through
        ' RightFieldName, and the result names both the new table and its one column.
        TextField = Parameters.SourceFileNameTxt
        strBrakets = ""
        strPath = Parameters.SourceFileName
        ' InStrRev finds the last dot, so only the final extension is cut: "a.b.doc" becomes
        ' "a.b". A name with no dot is kept whole.
        FilePos = InStrRev(TextField, ".")
        If FilePos > 0 Then TextField = Left(TextField, FilePos - 1)
        TextField = RightFieldName(TextField)
        Try
            ' FileTmp keeps the byte length of the source, which later bounds the line loop. An
            ' empty file returns False without setting Returned or ErrStr.
            FileTmp = FileLen(strPath)
            If FileTmp = 0 Then
                If bWarnings Then Console.WriteLine(Parameters.SourceFileName & " file is empty!")
                Doc2Mdb = False
                Exit Function
            End If
            ' FileGet on a String in Binary mode reads as many characters as the string already
            ' holds, so the buffer is pre-sized to the file length before the read.
            RetStr = New String(" "c, FileLen(strPath))
            i = FreeFile()
            FileOpen(i, strPath, OpenMode.Binary)
            FileGet(i, RetStr)
            FileClose(i)
            ' The first search looks for a fixed marker sequence (strBrakets is still empty here
            ' and is padded to 92 zero characters). When it is found, the text starts 95
            ' characters past the marker's start.
            FilePos = InStr(RetStr, (ChrW(0) & Chr(148) & ChrW(8) & strBrakets.PadLeft(92, ChrW(0))))
            If FilePos > 0 Then
                FilePos = FilePos + 95
                StrFldVal = Mid(RetStr, FilePos)
                ' TmpPos is the end marker's position minus one, so it counts the characters
                ' before that marker and is used as the length at the cut below. An end marker at
                ' position 1 gives 0 and fails too.
                TmpPos = InStr(StrFldVal, ChrW(24) & ChrW(0) & Chr(161) & ChrW(1) & ChrW(0) & Chr(164) & Chr(208) & "/" & Chr(165) & Chr(224) & "=" & Chr(166), CompareMethod.Binary) - 1
                If TmpPos <= 0 Then
                    Doc2Mdb = False
                    Exit Function
                End If
            Else
                ' The fallback looks for another start sequence. The end is then a terminator made
                ' of 30 zero characters, a one-character value and two zeros. The values 4, 3, 5,
                ' 6 and 7 are tried in that order, and the first one found wins.
                strBrakets = ""
                strBrakets = strBrakets.PadLeft(30, ChrW(0)) & ChrW(4) & ChrW(0) & ChrW(0)
                FilePos = InStr(RetStr, (ChrW(2) & ChrW(0) & Chr(217) & ChrW(0) & ChrW(0) & ChrW(0)))
                If FilePos = 0 Then
                    FilePos = InStr(RetStr, "", CompareMethod.Binary)
                    If FilePos = 0 Then
                        Doc2Mdb = False
                        Exit Function
                    End If
                    FilePos = FilePos + 806
                Else
                    ' The start sequence searched just above is six characters long, so adding 6
                    ' begins the text right after it.
                    FilePos = FilePos + 6
                End If
                ' Here TmpPos is the terminator's 1-based position inside the slice starting at
                ' FilePos. The cut below therefore also takes the terminator's first character, a
                ' zero, which the zero removal then drops.
                TmpPos = InStr(Mid(RetStr, FilePos), strBrakets, CompareMethod.Binary)
                If TmpPos = 0 Then
                    strBrakets = ""
                    strBrakets = strBrakets.PadLeft(30, ChrW(0)) & ChrW(3) & ChrW(0) & ChrW(0)
                    TmpPos = InStr(Mid(RetStr, FilePos), strBrakets, CompareMethod.Binary)
                    If TmpPos = 0 Then
                        strBrakets = ""
                        strBrakets = strBrakets.PadLeft(30, ChrW(0)) & ChrW(5) & ChrW(0) & ChrW(0)
                        TmpPos = InStr(Mid(RetStr, FilePos), strBrakets, CompareMethod.Binary)
                        If TmpPos = 0 Then
                            strBrakets = ""
                            strBrakets = strBrakets.PadLeft(30, ChrW(0)) & ChrW(6) & ChrW(0) & ChrW(0)
                            TmpPos = InStr(Mid(RetStr, FilePos), strBrakets, CompareMethod.Binary)
                            If TmpPos = 0 Then
                                strBrakets = ""
                                strBrakets = strBrakets.PadLeft(30, ChrW(0)) & ChrW(7) & ChrW(0) & ChrW(0)
                                TmpPos = InStr(Mid(RetStr, FilePos), strBrakets, CompareMethod.Binary)
                                If TmpPos = 0 Then
                                    Doc2Mdb = False
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' All zero characters are removed and each CR becomes LF. The line loop further down
            ' splits rows on LF only.
            RetStr = Replace(Replace(Mid(RetStr, FilePos, TmpPos), ChrW(0), "", 1, -1, CompareMethod.Binary), ChrW(13), ChrW(10), 1, -1, CompareMethod.Binary)
            ' A trailing LF is added so the last line is also found. The loop ends as soon as no
            ' LF remains.
            If Right(RetStr, 1) <> ChrW(10) Then RetStr = RetStr & ChrW(10)
            ' The replacements nest, so the innermost one runs first. Single quotes and character
            ' 146 become double quotes, several control characters are dropped, and each remaining
            ' character 7 becomes LF, which starts a new row.
            StrFldVal = Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(RetStr, "'", """", 1, -1, CompareMethod.Binary), Chr(146), """", 1, -1, CompareMethod.Binary), Chr(160) & vbCr, "", 1, -1, CompareMethod.Binary), vbCr & ChrW(7), "", 1, -1, CompareMethod.Binary), ChrW(7), vbLf, 1, -1, CompareMethod.Binary), ChrW(8), "", 1, -1, CompareMethod.Binary), ChrW(25) & " ", """", 1, -1, CompareMethod.Binary), ChrW(28), "", 1, -1, CompareMethod.Binary), ChrW(29), "", 1, -1, CompareMethod.Binary)
            If Len(StrFldVal) > 0 Then
                ' When the text opens with the character codes 63 and 160, those two are replaced
                ' by "- ".
                If CStr(Asc(Mid(StrFldVal, 1, 1))) = "63" Then
                    If CStr(Asc(Mid(StrFldVal, 2, 1))) = "160" Then
                        StrFldVal = "- " & Mid(StrFldVal, 3)
                    End If
                End If
            End If
            ' This second chain removes any remaining CR and the characters 160 and 1. It maps 150
            ' and 151 to "-", 133 to "...", 147 and 148 to double quotes, and the pair 183,240 to
            ' "*".
            RetStr = Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(StrFldVal, vbCr, "", 1, -1, CompareMethod.Binary), Chr(150), "-", 1, -1, CompareMethod.Binary), Chr(183) & Chr(240), "*", 1, -1, CompareMethod.Binary), Chr(133), "...", 1, -1, CompareMethod.Binary), Chr(160), "", 1, -1, CompareMethod.Binary), ChrW(1), "", 1, -1, CompareMethod.Binary), Chr(151), "-", 1, -1, CompareMethod.Binary), Chr(147), """", 1, -1, CompareMethod.Binary), Chr(148), """", 1, -1, CompareMethod.Binary)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr &= vbLf & ex.Message
            ' Return code 4 marks read or file errors. Code 9, set below, marks a failure in a
            ' database statement.
            Returned = 4
            Doc2Mdb = False
            Exit Function
        End Try

        Dim s As FileInfo, t As FileInfo
        Try
            ' Any earlier TEMP_XLS.mdb is deleted, and a failed delete is ignored because CopyTo
            ' with overwrite True replaces the file anyway.
            s = New FileInfo(AppPath & "TEMP_XLS.mdb")
            If s.Exists Then
                Try
                    Kill(AppPath & "TEMP_XLS.mdb")
                Catch ex As Exception

                End Try
            End If
            ' The working database is made by copying AccessXML.dll from the program folder. That
            ' copy is then opened through the Jet provider, so the DLL file must hold an Access
            ' database.
            t = New FileInfo(AppPath & "AccessXML.dll")
            If Not t.Exists Then
                Console.WriteLine("The 'AccessXML.dll' library does not exist!")
                ErrStr &= vbLf & "The 'AccessXML.dll' library does not exist!"
                Returned = 4
                Doc2Mdb = False
                Exit Function
            End If
            t.CopyTo(AppPath & "TEMP_XLS.mdb", True)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr &= vbLf & ex.Message
            Returned = 4
            Doc2Mdb = False
            Exit Function
        End Try

        Dim sConnectionString As String, sSql As String, cmd As System.Data.OleDb.OleDbCommand

        Try
            sConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "TEMP_XLS.mdb"
            Dim cn As New OleDbConnection(sConnectionString)
            cn.Open()

            'create new table for the document
            sSql = "Create table " & TextField & " (" & TextField & " Text(255))"
            ' A failed CREATE TABLE closes the connection and returns False with code 9. An
            ' existing table of that name cannot remain, since the database is freshly copied.
            Try
                cmd = New OleDbCommand(sSql, cn)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception
                cn.Close()
                Console.WriteLine(ex.Message)
                ErrStr &= vbLf & ex.Message
                Returned = 9
                Doc2Mdb = False
                Exit Function
            End Try

            ' FilePos walks RetStr one line at a time. TmpPos is the distance to the next LF, the
            ' row text is the TmpPos-1 characters before it, and FilePos then moves just past that
            ' LF.
            FilePos = 1
            Do
                TmpPos = InStr(Mid(RetStr, FilePos), vbLf, CompareMethod.Binary)
                If TmpPos = 0 Then Exit Do
                ' The loop also stops once FilePos+1 is greater than the source file's byte length
                ' held in FileTmp.
                If (FilePos + 1) > FileTmp Then Exit Do
                StrFldVal = Replace(Mid(RetStr, FilePos, TmpPos - 1), vbLf, "")

                'Deleting Hyperlink Fields
                LinePos = InStr(StrFldVal, ChrW(19) & " ", CompareMethod.Binary)
                ' Only the first field per line is handled. Text from ChrW(19)+space through
                ' ChrW(20) is cut out and every ChrW(21) is removed, so "a",19," X",20,"b",21
                ' gives "ab". Nothing is cut unless ChrW(20) comes after the start.
                If LinePos > 0 Then
                    CutLen = InStr(StrFldVal, ChrW(20), CompareMethod.Binary)
                    If CutLen > LinePos Then
                        StrFldVal = Replace(Mid(StrFldVal, 1, LinePos - 1) & Mid(StrFldVal, CutLen + 1), ChrW(21), "", 1, -1, CompareMethod.Binary)
                    End If
                End If

                Str1 = Len(StrFldVal)
                ' A line no longer than WordWdth is stored as one row through a parameterised
                ' insert. GoTo NextLoop then skips the wrapping code.
                If Str1 <= Parameters.WordWdth Then
                    sSql = "Insert into " & TextField & " values (?)"
                    Try
                        cmd = New OleDbCommand(sSql, cn)
                        cmd.Parameters.AddWithValue("@Line", StrFldVal)
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                        GoTo NextLoop
                    Catch ex As Exception
                        cn.Close()
                        Console.WriteLine(ex.Message)
                        ErrStr &= vbLf & ex.Message
                        Returned = 9
                        Doc2Mdb = False
                        Exit Function
                    End Try
                End If
                ' Longer lines are split into rows of at most WordWdth characters, and each piece
                ' is inserted separately.
                LinePos = 1
                CutLen = Parameters.WordWdth
                Do While LinePos <= Str1
                    CutLen = Parameters.WordWdth
                    ' The cut uses the full width if the chunk ends in a space or the next
                    ' character is a space. Otherwise it falls just after the chunk's last space,
                    ' unless there is none or it lies before half the width. Example with WordWdth
                    ' 10 and "hello world again": the rows are "hello ", "world " and "again".
                    If (Right(Mid(StrFldVal, LinePos, CutLen), 1) = " ") Or (Mid(StrFldVal, LinePos + CutLen, 1) = " ") Then GoTo CreateRS
                    CutLen = InStrRev(Mid(StrFldVal, LinePos, CutLen), " ")
                    If (CutLen = 0 Or CutLen < CInt(Parameters.WordWdth / 2)) Then CutLen = Parameters.WordWdth
CreateRS:
                    sSql = "Insert into " & TextField & " values (?)"
                    Try
                        cmd = New OleDbCommand(sSql, cn)
                        cmd.Parameters.AddWithValue("@Line", Mid(StrFldVal, LinePos, CutLen))
                        cmd.ExecuteNonQuery()
                        cmd.Cancel()
                    Catch ex As Exception
                        cn.Close()
                        Console.WriteLine(ex.Message)
                        ErrStr &= vbLf & ex.Message
                        Returned = 9
                        Doc2Mdb = False
                        Exit Function
                    End Try
                    ' LinePos moves past the characters just stored, and trailing spaces stay in
                    ' the row they ended.
                    LinePos = LinePos + CutLen
                Loop
NextLoop:
                FilePos = FilePos + TmpPos
            Loop
            cn.Close()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            ErrStr &= vbLf & ex.Message
            Returned = 4
            Doc2Mdb = False
            Exit Function
        End Try
        Return True
    End Function

    ''' <summary>
    ''' DecodeUTF8 turns byte sequences whose lead character code is 192 to 253 into numeric
    ''' "&amp;#n;" references. Each following character adds six bits.
    ''' </summary>
    Public Function DecodeUTF8(ByVal SourceStr As String) As String

        Dim ft As Boolean, i As Long, cool As Long, fnd As Integer, cnt As Long
        Dim mid1 As String, newfin As String

        'we'll find bytes html cannot work with
        ft = False
        ' This is a quick scan. If no character from 192 to 253 is present, the input is returned
        ' unchanged.
        For i = 192 To 253
            If InStr(SourceStr, Chr(i), CompareMethod.Binary) > 0 Then
                ft = True
                Exit For
            End If
        Next

        If ft = True Then

            ' cool marks the start of text not yet copied into newfin, and cnt holds the position
            ' of the current lead character.
            cool = 1
            fnd = 1
            For i = 1 To Len(SourceStr)
                mid1 = Mid(SourceStr, i, 1)
                If Asc(mid1) >= 192 And Asc(mid1) < 254 Then
                    cnt = i
                    If Asc(mid1) >= 128 And Asc(mid1) < 224 Then
                        mid1 = "&#" & CStr((Asc(mid1) - 192) * 64 + Asc(Mid(SourceStr, i + 1, 1)) - 128) & ";"
                        i = i + 1
                    ElseIf Asc(mid1) >= 224 And Asc(mid1) < 240 Then
                        ' Three-character example with codes 226, 130 and 172:
                        ' (226-224)*4096+(130-128)*64+(172-128)=8364.
                        mid1 = "&#" & CStr((Asc(mid1) - 224) * 4096 + (Asc(Mid(SourceStr, i + 1, 1)) - 128) * 64 + (Asc(Mid(SourceStr, i + 2, 1)) - 128)) & ";"
                        i = i + 2
                    ElseIf Asc(mid1) >= 240 And Asc(mid1) < 248 Then
                        mid1 = "&#" & CStr((Asc(mid1) - 240) * 262144 + (Asc(Mid(SourceStr, i + 1, 1)) - 128) * 4096 + (Asc(Mid(SourceStr, i + 2, 1)) - 128) * 64 + (Asc(Mid(SourceStr, i + 3, 1)) - 128)) & ";"
                        i = i + 3
                    ElseIf Asc(mid1) >= 248 And Asc(mid1) < 252 Then
                        mid1 = "&#" & CStr((Asc(mid1) - 248) * 16777216 + (Asc(Mid(SourceStr, i + 1, 1)) - 128) * 262144 + (Asc(Mid(SourceStr, i + 2, 1)) - 128) * 4096 + (Asc(Mid(SourceStr, i + 3, 1)) - 128) * 64 + (Asc(Mid(SourceStr, i + 4, 1)) - 128)) & ";"
                        i = i + 4
                    ElseIf Asc(mid1) >= 252 And Asc(mid1) < 254 Then
                        mid1 = "&#" & CStr((Asc(mid1) - 252) * 1073741824 + (Asc(Mid(SourceStr, i + 1, 1)) - 128) * 16777216 + (Asc(Mid(SourceStr, i + 2, 1)) - 128) * 262144 + (Asc(Mid(SourceStr, i + 3, 1)) - 128) * 4096 + (Asc(Mid(SourceStr, i + 4, 1)) - 128) * 64 + (Asc(Mid(SourceStr, i + 5, 1)) - 128)) & ";"
                        i = i + 5
                    End If
                    ' The plain text between cool and the lead character is copied, then the
                    ' reference is appended. cool moves past the continuation characters that i
                    ' skipped.
                    newfin = newfin & Mid(SourceStr, cool, cnt - cool) & mid1
                    cool = i + 1
                End If
            Next
            ' The text after the last converted sequence is appended unchanged.
            newfin &= Mid(SourceStr, cool)
            Return newfin
        End If

        Return SourceStr

    End Function


End Module
