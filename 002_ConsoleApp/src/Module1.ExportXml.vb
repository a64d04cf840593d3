' Converts each loaded table into XML text and writes all of it to the target file. For every
' table, GetATable fills dsAll, a copy may be re-typed to strings and marked for escaping, and
' DataSet.WriteXml writes it to a scratch file. That file is read back as text, and its root, row
' and column tags are renamed through BuildTagOpen and BuildTagClose. When Scenario is YES, rows
' from the ScnrSets settings table add nested group tags around columns by level. The joined text
' is written out and, depending on WritingMethod, re-read to add a schema or given a DOCTYPE,
' after which the first enabled stored macro runs on it. The string cutting counts on WriteXml's
' layout: one element per line, rows indented two spaces and columns four.
Imports System.Xml
Imports System.Data.OleDb
Imports System.IO

Partial Module Module1
    ''' <summary>
    ''' Returns True on success and False on failure. A GetATable failure returns at once. A failed
    ''' WS re-read adds a tag-schema hint to ErrStr. Other uncaught exceptions set Returned to 13.
    ''' Works through shared module state (Parameters, dsAll, tblNames, iAllLast, DTDString,
    ''' SourceTableName, SourceColumnName) rather than arguments.
    ''' </summary>
    Private Function ExportXmlToFile() As Boolean
        Dim strTmp, strTmpTag, strTmpTagNew As String
        Dim strTmpTblAll, strTmpAll As String
        Dim strApp, strTarget, strNew2 As String
        Dim iStart As Integer
        Dim bHasPfxSfx, bContainRow As Boolean
        Dim iFileNum, iNewLen, iTmp, iFac, iFc, jCnt, iTmpRow, iTmpCol As Integer
        Dim dtSettings As DataTable
        Dim iTmpFound As Integer
        Dim strRowsTag, strColsTag, strs, strOneRow As String
        Dim dscTmp As DataSet
        Dim drr As DataRow
        Dim dColTmp As DataColumn
        Dim drNew As DataRow
        Dim iTmpBackLvl As Integer
        Dim iScnrCnt As Integer
        Dim strOleDbCmdScnr As String
        Dim oleDBcmdScnr As OleDbCommand
        Dim objDsLink As OleDbConnection
        Dim oleDAScnr As OleDbDataAdapter
        Dim strTmpFinal, strTmpColNew As String
        Dim ex4 As Exception
        Dim dscTmp1 As System.Data.DataSet
        Dim fs1 As System.IO.FileStream
        Dim xmlTextReader1 As System.Xml.XmlTextReader
        Dim sFileContent As String
        Dim iHaveNode, iNodeNameLen As Integer
        Dim ex3 As Exception
        Dim macros(,) As String
        Dim j As Integer
        Dim strMacroName As String

        Try
            ' Scratch path, deleted again just before the final write; the output itself goes to
            ' Parameters.TargetFileName.
            strTarget = AppPath & "Temp.xml"
            ' Default sizes only; both arrays are rebuilt per table when Scenario is YES, the only
            ' case that reads them.
            Dim strPfxSfx(1, 2), strD(1, 2) As String
            Dim dCol As DataColumn
            Dim r2 As Integer
            Dim drr2 As DataRow
            Dim strKey As String

            Try
                ' Any earlier output is deleted first, and a failure such as the file not existing
                ' is ignored, because the binary write below does not shorten an existing file.
                Kill(Parameters.TargetFileName)
            Catch ex3
            End Try
            ' bFirstLine takes the NeedXSLtemplate setting only with the default field tagging
            ' (empty tag1Field and a tag2Field of SourceColName); any other field tagging makes it
            ' False.
            bFirstLine = IIf(Not ((Parameters.tag1Field = "") And (Parameters.tag2Field = "SourceColName")), False, Parameters.NeedXSLtemplate = "YES")
            ' One pass per table; the text for all tables builds up in strTmpAll, and only the
            ' first and last passes add the prologue and the outer closing tag.
            For iTmp = 0 To iAllLast - 1
                bHasPfxSfx = False
                strApp = AppPath & "TempXML.xml"
                SheetName = tblNames(iTmp)
                ' The table tags are collected for the DTD root element declaration.
                strTmpTblAll = strTmpTblAll & TableTag(iTmp + 1) & ", "
                ' GetATable loads the table named by SheetName into dsAll; on failure nothing is
                ' written to the target.
                If Not GetATable() Then
                    ExportXmlToFile = False
                    Exit Function
                End If
                ' Settings rows are matched on source file and table and ordered by ColIdx; the
                ' code below treats the k-th settings row as the k-th column of the table.
                If Parameters.Scenario = "YES" Then
                    dscTmp = New DataSet
                    objDsLink = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & Parameters.TableSettings)
                    objDsLink.Open()
                    oleDAScnr = New OleDbDataAdapter
                    strPath = Parameters.SourceFileName
                    oleDAScnr.TableMappings.Add("Table", "ScnrSets")
                    strOleDbCmdScnr = "Select * from ScnrSets where fileName=? and tableName=? order by ColIdx"
                    oleDBcmdScnr = New OleDbCommand(strOleDbCmdScnr, objDsLink)
                    oleDBcmdScnr.CommandType = CommandType.Text
                    oleDBcmdScnr.Parameters.AddWithValue("@fileName", If(strPath, ""))
                    ' Apostrophes in the sheet name are swapped for double quotes before matching
                    ' the stored tableName.
                    oleDBcmdScnr.Parameters.AddWithValue("@tableName", If(Replace(SheetName, "'", """"), ""))
                    oleDAScnr.SelectCommand = oleDBcmdScnr
                    oleDAScnr.Fill(dscTmp)

                    oleDAScnr.Dispose()
                    oleDAScnr = Nothing
                    oleDBcmdScnr.Cancel()
                    dtSettings = dscTmp.Tables("ScnrSets")
                    dscTmp.Dispose()
                    objDsLink.Close()
                    ' Indexed by column below, so sized for every column, listed in the settings or not.
                    ReDim strPfxSfx(Math.Max(dtSettings.Rows.Count, dsAll.Tables(SheetName).Columns.Count), 2)
                    ' One pass over the settings: iFc ends as the deepest level found, at least 1,
                    ' and prefixes and suffixes are stored by settings row position.
                    iTmpCol = 0
                    iFac = 1
                    iFc = 1
                    For Each drr In dtSettings.Rows
                        iTmpBackLvl = GetLevel(drr.Item("Lvl").ToString)
                        If iTmpBackLvl > iFc Then iFc = iTmpBackLvl
                        If (drr.Item("Prefix").ToString <> "") Or (drr.Item("Suffix").ToString <> "") Then
                            bHasPfxSfx = True
                            strPfxSfx(iTmpCol, 0) = drr.Item("Prefix").ToString
                            strPfxSfx(iTmpCol, 1) = drr.Item("Suffix").ToString
                        End If
                        iTmpCol += 1
                    Next
                    ' strD holds, per level, the open group tag in column 1 and its optional rows
                    ' tag in column 2, so it is sized by the deepest level.
                    ReDim strD(iFc, 2)
                End If
                dscTmp1 = dsAll.Clone
                ' Prefixes and suffixes are applied only in this branch; when neither EmptyTags
                ' nor EncodeLow is YES, the table is copied as it is.
                If Parameters.EmptyTags = "YES" Or Parameters.EncodeLow = "YES" Then

                    dscTmp1 = dsAll.Clone
                    Dim dtNew1, dtNew2 As DataTable
                    dtNew1 = dsAll.Tables(SheetName)
                    dtNew2 = dscTmp1.Tables(SheetName)

                    ' The clone has no rows yet, so each column can become String and then hold
                    ' marker characters, prefixes and suffixes whatever its source type.
                    For Each dColTmp In dtNew2.Columns
                        dColTmp.DataType = System.Type.GetType("System.String")
                    Next

                    For Each drr2 In dtNew1.Rows
                        drNew = dtNew2.NewRow
                        ' r2 is the column position, used to pick that column's prefix and suffix.
                        r2 = 0
                        For Each dCol In dtNew1.Columns
                            ' A null is written as "Null" plus Chr(28) so it can be told apart
                            ' from an empty string. When EmptyTags is YES, its written form
                            ' "Null&#x1C;" is removed, which leaves an empty element; otherwise
                            ' the null is kept and its element left out, as without EncodeLow.
                            strKey = IIf(drr2.IsNull(dCol), "Null" & Chr(28), drr2.Item(dCol).ToString)
                            If Parameters.EncodeLow = "YES" Then
                                ' Each marked character gets a Chr(29) in front of it. WriteXml
                                ' writes Chr(29) as "&#x1D;", and the replacements after the
                                ' read-back turn each marked pair into a character reference. A
                                ' double quote becomes Chr(28) plus an apostrophe, which later
                                ' becomes "&quot;".
                                strKey = Replace(strKey, Chr(10), Chr(29) & Chr(10))
                                strKey = Replace(strKey, "/", Chr(29) & "/")
                                strKey = Replace(strKey, "-", Chr(29) & "-")
                                strKey = Replace(strKey, "'", Chr(29) & "'")
                                strKey = Replace(strKey, """", Chr(28) & "'")
                            End If
                            If bHasPfxSfx Then
                                ' The prefix and suffix are added after marking, so their own
                                ' characters are not marked. They also wrap the "Null" marker of a
                                ' null value, so with EmptyTags only the prefix and suffix stay.
                                strKey = strPfxSfx(r2, 0) & strKey & strPfxSfx(r2, 1)
                            End If
                            r2 += 1
                            If Parameters.EmptyTags = "YES" Or Not drr2.IsNull(dCol) Then drNew.Item(dCol.ColumnName) = strKey
                        Next
                        dtNew2.Rows.Add(drNew)
                    Next
                    ' AcceptChanges marks the added rows unchanged, so a DiffGram write lists them
                    ' as current data and not as insertions.
                    dscTmp1.AcceptChanges()
                    dscTmp1.GetChanges()
                Else
                    dscTmp1 = dsAll.Copy
                End If
                ' Every column gets the same mapping, and an unknown MappingMethod keeps the
                ' column's existing mapping. Of these four, only E has its own row handling below;
                ' the others take the one-line-per-row path.
                For Each dColTmp In dscTmp1.Tables(SheetName).Columns
                    Select Case Parameters.MappingMethod
                        Case "E"
                            dColTmp.ColumnMapping = MappingType.Element
                        Case "A"
                            dColTmp.ColumnMapping = MappingType.Attribute
                        Case "R"
                            dColTmp.ColumnMapping = MappingType.SimpleContent
                        Case "H"
                            dColTmp.ColumnMapping = MappingType.Hidden
                    End Select
                Next
                ' WD and TX write like NS; their DTD is added later, TX inside each table and WD
                ' as a DOCTYPE in the final file. An unknown value leaves no scratch file, so the
                ' read below throws and the export ends with error 13.
                Select Case Parameters.WritingMethod
                    Case "NS"
                        dscTmp1.WriteXml(strApp, XmlWriteMode.IgnoreSchema)
                    Case "WS"
                        dscTmp1.WriteXml(strApp, XmlWriteMode.WriteSchema)
                    Case "DG"
                        dscTmp1.WriteXml(strApp, XmlWriteMode.DiffGram)
                    Case "WD"
                        dscTmp1.WriteXml(strApp, XmlWriteMode.IgnoreSchema)
                    Case "TX"
                        dscTmp1.WriteXml(strApp, XmlWriteMode.IgnoreSchema)
                End Select
                ' The whole scratch file is read in one binary read into a string of the same
                ' length.
                strTmp = New String(" ", FileLen(strApp))
                iFileNum = FreeFile()
                FileOpen(iFileNum, strApp, OpenMode.Binary)
                FileGet(iFileNum, strTmp)
                FileClose(iFileNum)
                ' Mono writes LF line ends; the cuts below count on the CR LF that .NET writes.
                If InStr(strTmp, vbCr) = 0 Then strTmp = Replace(strTmp, vbLf, vbCrLf)
                Try
                    Kill(strApp)
                Catch ex3
                End Try
                ' With Clear13 set, every line ends in a bare LF from here on.
                If Parameters.Clear13 = "YES" Then
                    strTmp = Replace(strTmp, Chr(13), "")
                End If
                ' The declaration line is discarded up to its line feed. The first ">" found after it
                ' is taken as the end of the DataSet root start tag.
                strTmp = Mid(strTmp, InStr(strTmp, vbLf))
                ' strTmp now starts with the LF that ended the declaration, so the root name
                ' begins at position 3, and iTmpFound marks the end of the root start tag.
                iTmpFound = InStr(strTmp, ">")
                If iTmpFound > 0 Then
                    ' An empty root, for example LF + "<Root />", has its ">" at 9, which gives a
                    ' name from position 3 of length 9 - 5 = 4. The tag is renamed to the table's
                    ' level-2 tag and stays self-closed.
                    If Mid(strTmp, iTmpFound - 2, 2) = " /" Then
                        SourceTableName = Mid(strTmp, 3, iTmpFound - 5)
                        strTmp = "<" & BuildTagOpen(2, iTmp + 1, "") & " /" & Mid(strTmp, iTmpFound)
                    Else
                        iTmpFound = InStr(strTmp, ">")
                        If iTmpFound > 0 Then
                            ' The root name is the text before the first space, and any attributes
                            ' after it stay on the renamed tag. For example, LF + "<Root a="1">"
                            ' keeps the text ' a="1"', taken from 7 with length 13 - 3 - 4 = 6.
                            SourceTableName = Split(Mid(strTmp, 3, iTmpFound - 3), " ")(0)
                            strTmpTag = "<" & BuildTagOpen(2, iTmp + 1, "") & Mid(strTmp, 3 + Len(SourceTableName), iTmpFound - 3 - Len(SourceTableName)) & ">"
                            If Parameters.WritingMethod = "TX" Then
                                '*** DTD schema here ******
                                DTDString = ""
                                BuildTableDtd(SheetName)
                                ' For TX, the DTD that BuildTableDtd leaves in DTDString follows
                                ' the level-2 start tag, and the rows are wrapped in an added
                                ' <dataset> element.
                                strTmpTag = strTmpTag & vbLf & DTDString & vbLf & "<dataset>" & vbLf
                            End If
                            strTmp = strTmpTag & Mid(strTmp, iTmpFound + 1)
                        End If
                    End If
                End If
                ' The last close tag in the text is the root's; it becomes the table's level-2
                ' close tag, with </dataset> in front for TX.
                iTmpFound = InStrRev(strTmp, "</")
                If iTmpFound > 0 Then
                    strTmp = Mid(strTmp, 1, iTmpFound - 1) & IIf(Parameters.WritingMethod = "TX", "</dataset>" & vbLf, "") & "</" & BuildTagClose(2, iTmp + 1) & ">"
                End If
                ' These three first-pass lines are added in reverse, so the file starts with the
                ' declaration, then the IsDemo comment (left out for WS), then the level-1 start
                ' tag. That tag and its close are dropped when RidDBtags is YES and there is only
                ' one table.
                If (iTmp = 0) Then strTmp = IIf((Parameters.RidDBtags = "YES") And (iAllLast = 1), "", "<" & BuildTagOpen(1, 0, "") & ">" & vbLf) & strTmp & vbLf
                If (iTmp = 0) Then strTmp = IIf(IsDemo And (Parameters.WritingMethod <> "WS"), "<!-- This XML file is generated by Drareren XML Converter evaluation version -->" & vbLf, "") & strTmp & vbLf
                If (iTmp = 0) Then strTmp = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes"" ?>" & vbLf & strTmp & vbLf
                If iTmp = iAllLast - 1 Then
                    strTmp = strTmp & vbLf & IIf((Parameters.RidDBtags = "YES") And (iAllLast = 1), "", "</" & BuildTagClose(1, 0) & ">")
                End If

                ' Every occurrence of the encoded sheet name, in tags and values alike, becomes
                ' the encoded name without $ and apostrophes; the tag searches below build their
                ' names the same way.
                strTmp = Replace(strTmp, XmlConvert.EncodeName(SheetName), XmlConvert.EncodeName(Replace(Replace(SheetName, "$", ""), "'", "")))

                ' Removes the _fielD_ text from the whole table output, names and values alike.
                If (Parameters.FastXls <> "YES") AndAlso bNeedRevised Then
                    strTmp = Replace(strTmp, "_fielD_", "")
                End If
                ' Both replacements run for every table, but only text marked while EncodeLow was
                ' YES contains these markers.
                strTmp = Replace(strTmp, "&#x1C;'", "&quot;")
                strTmp = Replace(strTmp, "&#x1D;'", "&apos;")
                If Parameters.EncodeLow = "YES" Then
                    strTmp = Replace(strTmp, "&#x1D;" & vbLf, "&#10;")
                    strTmp = Replace(strTmp, "&#x1D;/", "&#47;")
                    strTmp = Replace(strTmp, "&#x1D;-", "&#45;")
                End If
                If Parameters.EmptyTags = "YES" Then
                    strTmp = Replace(strTmp, "Null&#x1C;", "")
                End If

                ' iTmpFound is one character before the "<" of the level-2 close tag, so
                ' Mid(strTmp, iTmpFound) later keeps that character along with the tag.
                iTmpFound = InStrRev(strTmp, "</" & Replace(BuildTagClose(2, iTmp + 1), XmlConvert.EncodeName(SheetName), XmlConvert.EncodeName(Replace(Replace(SheetName, "$", ""), "'", "")))) - 1

                If iTmpFound > 0 Then
                    ' With Scenario off and the default record and field tagging, WriteXml's own
                    ' row and column names are kept and the table text is used as it stands.
                    If (Parameters.Scenario <> "YES") Then
                        If (Parameters.tag1Record = "") Then
                            If Parameters.tag2Record = "SourceTableName" Then
                                If Parameters.tag1Field = "" Then
                                    If Parameters.tag2Field = "SourceColName" Then
                                        If Parameters.tag3Field = "" Then
                                            If Parameters.tag4Field = "" Then
                                                GoTo nothing1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' The row text starts just past the level-2 start tag, whose sheet name was
                    ' renamed above as in the close tag.
                    strTmpTag = "<" & Replace(BuildTagOpen(2, iTmp + 1, ""), XmlConvert.EncodeName(SheetName), XmlConvert.EncodeName(Replace(Replace(SheetName, "$", ""), "'", "")))
                    ' InStr plus the tag length points just past the tag name. The +2 steps over
                    ' the closing ">" and one more character, so with CR LF line ends the row text
                    ' starts at the LF before the first row.
                    iStart = InStr(strTmp, strTmpTag) + Len(strTmpTag) + 2
                    ' strTmpFinal holds only the rows, from iStart up to two characters before the
                    ' level-2 close tag.
                    strTmpFinal = Mid(strTmp, iStart, iTmpFound - iStart)
                    ' Rows are written as elements named after the table, so the renamed, encoded
                    ' sheet name is what each row start tag is searched for.
                    SourceTableName = XmlConvert.EncodeName(Replace(Replace(SheetName, "$", ""), "'", ""))
                    iTmpRow = 1
                    strs = ""

                    ' Each pass cuts one row off the front of strTmpFinal, renames its tags for
                    ' row number iTmpRow and appends it to strs. The loop stops when no further
                    ' LF, two spaces, "<" and table name can be found.
                    While Len(strTmpFinal) > 1
                        iNewLen = InStr(Mid(strTmpFinal, 1), vbLf & "  <" & SourceTableName)
                        If iNewLen = 0 Then Exit While
                        iFc = InStr(Mid(strTmpFinal, 1), vbLf & "  <" & SourceTableName & " />")
                        ' Taken when the row found is written empty. For a table T, LF + "  <T />"
                        ' is 8 characters, so the chunk is characters 1 to 9 and the rest starts
                        ' at 10.
                        If iFc = iNewLen Then
                            iFc = Len(vbLf & "  <" & SourceTableName & " />") + 1
                            strTmpTagNew = Mid(strTmpFinal, 1, iFc) & IIf(Parameters.MappingMethod = "E", "", vbLf)
                            strTmpTagNew = Replace(strTmpTagNew, vbLf & "  <" & SourceTableName & " /", vbLf & "  <" & BuildTagOpen(3, iTmpRow, "") & " /")
                            iFc += 1
                        ElseIf Parameters.MappingMethod = "E" Then
                            iNewLen = InStr(Mid(strTmpFinal, 1), vbLf & "  </" & SourceTableName & ">")
                            iFc = iNewLen + Len(vbLf & "  </" & SourceTableName & ">")
                            strTmpTagNew = Mid(strTmpFinal, 1, iFc) & vbLf
                            strTmpTagNew = Replace(strTmpTagNew, vbLf & "  <" & SourceTableName & ">", vbLf & "  <" & BuildTagOpen(3, iTmpRow, "") & ">")
                            strTmpTagNew = Replace(strTmpTagNew, vbLf & "  </" & SourceTableName & ">", vbLf & "  </" & BuildTagClose(3, iTmpRow) & ">")
                            iTmpCol = 1

                            ' Walks the settings in ColIdx order. iScnrCnt is the current group
                            ' depth (1 for none), and group open and close lines go in front of
                            ' each column's element as the level rises, falls or changes group.
                            If Parameters.Scenario = "YES" Then
                                iScnrCnt = 1
                                bContainRow = True
                                For Each drr In dtSettings.Rows
                                    iTmpBackLvl = GetLevel(drr.Item("Lvl").ToString)
                                    SourceColumnName = XmlConvert.EncodeName(drr.Item("ColumnName").ToString)
                                    strColsTag = XmlConvert.EncodeName(Replace(Replace(Replace(Replace(Replace(drr.Item("SubTagName").ToString, "$", ""), "'", ""), "&", " AND "), "#", "No"), "@", " at "))
                                    strRowsTag = IIf(drr.Item("RowFlag"), XmlConvert.EncodeName(Replace(Replace(Replace(Replace(Replace(Replace(drr.Item("RowsTagName").ToString, "$", ""), "'", ""), "&", " AND "), "#", "No"), "@", " at "), " ", "_")), "")
                                    strOneRow = ""
                                    ' Deeper level: stores the group name (SubTag plus the level
                                    ' when SubTagName is empty) and the rows tag, and opens them
                                    ' before this column. The indent is 4 plus 2 per depth, so
                                    ' depth 1 gives 4 spaces. Only one level opens even when the
                                    ' level jumps by more.
                                    If iScnrCnt < iTmpBackLvl Then
                                        strD(iTmpBackLvl, 1) = IIf(drr.Item("SubTagName").ToString = String.Empty, "SubTag" & iTmpBackLvl, strColsTag)
                                        strD(iTmpBackLvl, 2) = strRowsTag
                                        If strD(iTmpBackLvl, 2) <> String.Empty Then strOneRow = vbLf & Space((iScnrCnt - 1) * 2 + 4) & "<" & strD(iTmpBackLvl, 2) & ">"
                                        strOneRow = strOneRow & vbLf & Space((iScnrCnt - 1) * 2 + 4) & "<" & strD(iTmpBackLvl, 1) & ">"
                                        strTmpTagNew = Replace(strTmpTagNew, vbLf & "    <" & SourceColumnName & ">", strOneRow & vbLf & "    <" & SourceColumnName & ">")
                                        strTmpTagNew = Replace(strTmpTagNew, vbLf & "    <" & SourceColumnName & " />", strOneRow & vbLf & "    <" & SourceColumnName & " />")
                                    ElseIf iScnrCnt > iTmpBackLvl Then
                                        For jCnt = iScnrCnt To iTmpBackLvl + 1 Step -1
                                            strOneRow = strOneRow & vbLf & Space((jCnt - 2) * 2 + 4) & "</" & strD(jCnt, 1) & ">"
                                            If strD(jCnt, 2) <> String.Empty Then strOneRow = strOneRow & vbLf & Space((jCnt - 2) * 2 + 4) & "</" & strD(jCnt, 2) & ">"
                                        Next
                                        strTmpTagNew = Replace(strTmpTagNew, vbLf & "    <" & SourceColumnName & ">", strOneRow & vbLf & "    <" & SourceColumnName & ">")
                                        strTmpTagNew = Replace(strTmpTagNew, vbLf & "    <" & SourceColumnName & " />", strOneRow & vbLf & "    <" & SourceColumnName & " />")
                                    Else
                                        ' Same level: a new non-empty SubTagName closes the
                                        ' current group and opens the new one, and also swaps the
                                        ' rows tag when that changes to a non-empty name. strD is
                                        ' not cleared between rows, so names left by the previous
                                        ' row take part in this check.
                                        If (strD(iTmpBackLvl, 1) <> strColsTag) And (strColsTag <> String.Empty) Then
                                            strOneRow = vbLf & Space((iTmpBackLvl - 2) * 2 + 4) & "</" & strD(iTmpBackLvl, 1) & ">"

                                            If (strD(iTmpBackLvl, 2) <> strRowsTag) And (strRowsTag <> String.Empty) Then

                                                If strD(iTmpBackLvl, 2) <> String.Empty Then strOneRow = strOneRow & vbLf & Space((iTmpBackLvl - 2) * 2 + 4) & "</" & strD(iTmpBackLvl, 2) & ">"
                                                If strRowsTag <> String.Empty Then strOneRow = strOneRow & vbLf & Space((iTmpBackLvl - 2) * 2 + 4) & "<" & strRowsTag & ">"
                                                strD(iTmpBackLvl, 2) = strRowsTag
                                            End If
                                            strOneRow = strOneRow & vbLf & Space((iTmpBackLvl - 2) * 2 + 4) & "<" & strColsTag & ">"
                                            strTmpTagNew = Replace(strTmpTagNew, vbLf & "    <" & SourceColumnName & ">", strOneRow & vbLf & "    <" & SourceColumnName & ">")
                                            strTmpTagNew = Replace(strTmpTagNew, vbLf & "    <" & SourceColumnName & " />", strOneRow & vbLf & "    <" & SourceColumnName & " />")
                                            strD(iTmpBackLvl, 1) = strColsTag
                                        End If
                                    End If
                                    iScnrCnt = iTmpBackLvl
                                    ' Row merging: this runs when the settings row has RowFlag,
                                    ' strs is not empty and every earlier column of this row was
                                    ' empty. The row text before this column's group tag is
                                    ' dropped, and trailing close lines are cut from strs, so this
                                    ' row continues inside the previous row's groups.
                                    If bContainRow And drr.Item("RowFlag") And (Len(strs) > 0) Then
                                        jCnt = InStr(strTmpTagNew, "<" & strD(iScnrCnt, 1) & ">")
                                        If jCnt > 0 Then
                                            strTmpTagNew = Space((iScnrCnt - 2) * 2 + 4) & Mid(strTmpTagNew, jCnt)
                                            jCnt = InStrRev(Mid(strs, 1, Len(strs) - 1), vbLf)
                                            ' Each cut removes the last line of strs only if it is
                                            ' the expected close tag. The order is the previous
                                            ' row's level-3 close, the parent's rows tag, the
                                            ' parent's group, then this level's rows tag.
                                            If (jCnt > 0) And (InStr(Mid(strs, jCnt), vbLf & "  </" & BuildTagClose(3, iTmpRow - 1) & ">") > 0) Then
                                                strs = Mid(strs, 1, jCnt)
                                            End If
                                            If strD(iScnrCnt - 1, 2) <> String.Empty Then
                                                jCnt = InStrRev(Mid(strs, 1, Len(strs) - 1), vbLf)
                                                If (jCnt > 0) And (InStr(Mid(strs, jCnt), "  </" & strD(iScnrCnt - 1, 2) & ">") > 0) Then
                                                    strs = Mid(strs, 1, jCnt)
                                                End If
                                            End If
                                            jCnt = InStrRev(Mid(strs, 1, Len(strs) - 1), vbLf)
                                            If (jCnt > 0) And (InStr(Mid(strs, jCnt), "  </" & strD(iScnrCnt - 1, 1) & ">") > 0) Then
                                                strs = Mid(strs, 1, jCnt)
                                            End If
                                            If strD(iScnrCnt, 2) <> String.Empty Then
                                                jCnt = InStrRev(Mid(strs, 1, Len(strs) - 1), vbLf)
                                                If (jCnt > 0) And (InStr(Mid(strs, jCnt), "  </" & strD(iScnrCnt, 2) & ">") > 0) Then
                                                    strs = Mid(strs, 1, jCnt)
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' bContainRow stays True only while every column so far in
                                    ' this row is written empty, either as a start tag followed at
                                    ' once by its close or as a self-closing tag.
                                    bContainRow = ((InStr(strTmpTagNew, vbLf & "    <" & SourceColumnName & "></") > 0) Or (InStr(strTmpTagNew, vbLf & "    <" & SourceColumnName & " />") > 0)) And bContainRow
                                    If (Parameters.FastXls = "NO") And bNeedRevised Then
                                        SourceColumnName = Replace(SourceColumnName, "_fielD_", "")
                                    End If
                                    strTmpColNew = SourceColumnName
                                    ' From here SourceColumnName holds the settings TagName; after
                                    ' the loop it names the last column, used to place the final
                                    ' group closes.
                                    SourceColumnName = drr.Item("TagName").ToString
                                    ' The column element is renamed to its level-4 tag with
                                    ' ColDataType and indented two more spaces for each group
                                    ' depth past 1. The close tag is matched only when TagSuffix
                                    ' and an LF follow it.
                                    strTmpTagNew = Replace(Replace(strTmpTagNew, vbLf & "    <" & strTmpColNew & ">", vbLf & Space((iScnrCnt - 1) * 2) & "    <" & BuildTagOpen(4, iTmpCol, drr.Item("ColDataType").ToString) & ">"), vbLf & "    <" & strTmpColNew & " />", vbLf & Space((iScnrCnt - 1) * 2) & "    <" & BuildTagOpen(4, iTmpCol, drr.Item("ColDataType").ToString) & " />")
                                    strTmpTagNew = Replace(strTmpTagNew, "</" & strTmpColNew & ">" & TagSuffix & vbLf, "</" & BuildTagClose(4, iTmpCol) & ">" & vbLf)
                                    iTmpCol += 1
                                Next
                                strOneRow = ""
                                ' After the last column, every group still open is closed, from
                                ' the current depth down to 1, and the closes go after the last
                                ' column's element, found by its TagName.
                                For jCnt = iScnrCnt To 1 Step -1
                                    If strD(jCnt, 1) <> String.Empty Then strOneRow = strOneRow & vbLf & Space((jCnt - 2) * 2 + 4) & "</" & strD(jCnt, 1) & ">"
                                    If strD(jCnt, 2) <> String.Empty Then strOneRow = strOneRow & vbLf & Space((jCnt - 2) * 2 + 4) & "</" & strD(jCnt, 2) & ">"

                                Next

                                If strOneRow <> "" Then
                                    strTmpTagNew = Replace(strTmpTagNew, "</" & SourceColumnName & ">" & vbLf, "</" & SourceColumnName & ">" & strOneRow & vbLf)
                                    strTmpTagNew = Replace(strTmpTagNew, "    <" & SourceColumnName & " />", "    <" & SourceColumnName & " />" & strOneRow)
                                End If
                            Else
                                ' Without Scenario, each column element is renamed by its position
                                ' in dsAll to a level-4 tag carrying the column's type name, for
                                ' example System.String.
                                For Each dColTmp In dsAll.Tables(SheetName).Columns
                                    SourceColumnName = XmlConvert.EncodeName(dColTmp.ColumnName)
                                    If (Parameters.FastXls = "NO") And bNeedRevised Then
                                        SourceColumnName = Replace(SourceColumnName, "_fielD_", "")
                                    End If
                                    strTmpTagNew = Replace(Replace(strTmpTagNew, vbLf & "    <" & SourceColumnName & ">", vbLf & "    <" & BuildTagOpen(4, iTmpCol, dColTmp.DataType.ToString) & ">"), vbLf & "    <" & SourceColumnName & " />", vbLf & "    <" & BuildTagOpen(4, iTmpCol, dColTmp.DataType.ToString) & " />")
                                    strTmpTagNew = Replace(strTmpTagNew, "</" & SourceColumnName & ">" & TagSuffix & vbLf, "</" & BuildTagClose(4, iTmpCol) & ">" & vbLf)
                                    iTmpCol += 1
                                Next
                            End If
                        Else
                            ' Attribute and other mappings give one line per row. The search
                            ' starts at position 3 to skip this row's own start, so iFc = iNewLen
                            ' + 2 is the LF of the next row and the chunk ends there. With no next
                            ' row the whole rest is taken, iFc becomes 2, and the next pass stops.
                            iNewLen = InStr(Mid(strTmpFinal, 3), vbLf & "  <" & SourceTableName & " ")
                            iFc = iNewLen + 2
                            strTmpTagNew = IIf(iNewLen = 0, Mid(strTmpFinal, 1), Mid(strTmpFinal, 1, iFc))
                            ' Inside attributes, the level-3 and level-4 names must be single
                            ' tokens, so quotes are removed and spaces and equals signs become
                            ' underscores.
                            strTmpTagNew = Replace(strTmpTagNew, "  <" & SourceTableName & " ", "  <" & Replace(Replace(Replace(BuildTagOpen(3, iTmpRow, ""), """", ""), " ", "_"), "=", "_") & " ")
                            iTmpCol = 1
                            For Each dColTmp In dsAll.Tables(SheetName).Columns
                                SourceColumnName = XmlConvert.EncodeName(dColTmp.ColumnName)
                                strTmpTagNew = Replace(strTmpTagNew, " " & SourceColumnName & "=""", " " & Replace(Replace(Replace(BuildTagOpen(4, iTmpCol, dColTmp.DataType.ToString), """", ""), " ", "_"), "=", "_") & "=""")
                                iTmpCol += 1
                            Next
                        End If
                        strs = strs & strTmpTagNew
                        ' In the element and attribute cases, the next pass starts at iFc, so the
                        ' chunk's last character also starts the remaining text; the joins are
                        ' repaired after the loop.
                        strTmpFinal = Mid(strTmpFinal, iFc)
                        iTmpRow += 1
                    End While
                    ' With element mapping and CR LF ends, a row chunk ends with CR plus the added
                    ' LF and the next starts with CR LF, so removing CR LF CR leaves one LF. For
                    ' other mappings, every CR LF pair is removed, leaving the LF that starts the
                    ' next row.
                    strs = Replace(strs, vbCrLf & IIf(Parameters.MappingMethod = "E", Chr(13), ""), "")
                    ' Puts the rewritten rows back between the level-2 start tag and the character
                    ' before its close tag, adding </dataset> for TX.
                    strTmp = Mid(strTmp, 1, iStart - 1) & strs & IIf(Parameters.WritingMethod = "TX", vbLf & "</dataset>" & vbLf, "") & Mid(strTmp, iTmpFound)
nothing1:
                End If
                strTmpAll = strTmpAll & strTmp & vbLf
            Next 'Next table

            ' XmlConvert.EncodeName turns a space into _x0020_ and a question mark into _x003F_.
            ' Across the whole output, the first becomes an underscore and the second is dropped,
            ' in names and values alike.
            strTmpAll = Replace(Replace(strTmpAll, "_x0020_", "_"), "_x003F_", "")
            ' A midnight time of " 12:00:00 AM" is cut where it ends an element or attribute
            ' value, leaving only the date.
            strTmpAll = Replace(Replace(strTmpAll, " 12:00:00 AM<", "<"), " 12:00:00 AM""", """")

            Try
                Kill(strTarget)
            Catch ex4
            End Try
            ' With UTF8 set to NO, the whole text goes through DecodeUTF8 before it is written.
            If Parameters.UTF8 = "NO" Then
                strTmpAll = DecodeUTF8(strTmpAll)
            End If
            '*** Writing string to File ***
            strTarget = Parameters.TargetFileName
            iFileNum = FreeFile()
            ' Binary FilePut writes into the target, which was deleted at the start so that no
            ' older bytes stay past the new end.
            FileOpen(iFileNum, strTarget, OpenMode.Binary)
            FilePut(iFileNum, strTmpAll)
            FileClose(iFileNum)
            ' WS re-reads the written file into a new DataSet and writes it back with an inline
            ' schema. If the renamed tags do not load, the error text suggests adjusting the tag
            ' schema and the export fails.
            If Parameters.WritingMethod = "WS" Then
                Try
                    dscTmp1 = New DataSet
                    fs1 = New FileStream(strTarget, FileMode.Open)
                    xmlTextReader1 = New XmlTextReader(fs1)
                    ' With no resolver, no external DTD or entity is fetched while reading.
                    xmlTextReader1.XmlResolver = Nothing
                    dscTmp1.ReadXml(xmlTextReader1)
                    xmlTextReader1.Close()
                    Try
                        Kill(strTarget)
                    Catch ex As Exception
                    End Try
                    dscTmp1.WriteXml(strTarget, XmlWriteMode.WriteSchema)
                    fs1.Close()
                    dscTmp1.Clear()
                    ' The rewrite may bring CRs back, so Clear13 strips them again from the new
                    ' file.
                    If Parameters.Clear13 = "YES" Then
                        sFileContent = New String(" ", FileLen(strTarget))
                        iFileNum = FreeFile()
                        FileOpen(iFileNum, strTarget, OpenMode.Binary)
                        FileGet(iFileNum, sFileContent)
                        FileClose(iFileNum)
                        Try
                            Kill(strTarget)
                        Catch ex2 As Exception
                        End Try
                        sFileContent = Replace(sFileContent, Chr(13), "")
                        iFileNum = FreeFile()
                        FileOpen(iFileNum, strTarget, OpenMode.Binary)
                        FilePut(iFileNum, sFileContent)
                        FileClose(iFileNum)
                    End If
                Catch ex1 As Exception
                    If fs1 IsNot Nothing Then fs1.Close()
                    Console.WriteLine(ex1.Message & vbLf & "Please adjust your XML tags schema.")
                    ErrStr = ErrStr & vbLf & ex1.Message & vbLf & "Please adjust your XML tags schema."
                    Return False
                End Try
            End If
            ' WD: after DTDfileWrite, the target is read again and a DOCTYPE holding DTDString is
            ' inserted right after its first line, the XML declaration.
            If Parameters.WritingMethod = "WD" Then
                DTDfileWrite()
                sFileContent = New String(" ", FileLen(strTarget))
                iFileNum = FreeFile()
                FileOpen(iFileNum, strTarget, OpenMode.Binary)
                FileGet(iFileNum, sFileContent)
                FileClose(iFileNum)
                Try
                    Kill(strTarget)
                Catch ex As Exception
                End Try
                iHaveNode = InStr(sFileContent, vbLf)
                If iHaveNode > 0 Then
                    ' The DOCTYPE names the single table tag when RidDBtags drops the outer tags
                    ' for a one-table export, and the level-1 tag otherwise.
                    strNew2 = Mid(sFileContent, 1, iHaveNode) & "<!DOCTYPE " & If((Parameters.RidDBtags = "YES") AndAlso (iAllLast = 1), TableTag(1), BuildTagClose(1, 0)) & " ["
                    strNew2 = strNew2 & vbLf
                    ' iNodeNameLen serves only as a flag. A value of 1 leaves out the root ELEMENT
                    ' declaration; 0 adds one listing every table tag with the trailing ", "
                    ' trimmed, so "A, B, " becomes "((A, B)*)".
                    iNodeNameLen = If((Parameters.RidDBtags = "YES") AndAlso (iAllLast = 1), 1, 0)
                    sFileContent = strNew2 & IIf(iNodeNameLen, "", "<!ELEMENT " & BuildTagClose(1, 0) & " ((" & Mid(strTmpTblAll, 1, Len(strTmpTblAll) - 2) & ")*)>" & vbLf) & DTDString & "]>" & vbLf & Mid(sFileContent, iHaveNode + 1)
                    iFileNum = FreeFile()
                    FileOpen(iFileNum, strTarget, OpenMode.Binary)
                    FilePut(iFileNum, sFileContent)
                    FileClose(iFileNum)
                End If
            End If

            'Macros
            Try
                ' Macros come from the stored application settings, and only the first entry whose
                ' key starts with 1 runs.
                macros = GetAllSettings("XMLConverter", "Micros")
                ' Any exception in this block, including a missing settings section, is swallowed,
                ' so a macro problem never fails the export.
                For j = LBound(macros) To UBound(macros)
                    If Mid(macros(j, 0), 1, 1) = "1" Then
                        ' Asterisks stand for spaces, and the command is the text after " | ". It
                        ' gets the target path as one argument with spaces turned into "|", and
                        ' Shell waits up to 100000 ms for it.
                        strMacroName = Replace(macros(j, 1), "*", " ")
                        strMacroName = Mid(strMacroName, InStr(strMacroName, " | ") + 3)
                        Shell(strMacroName & " " & Replace(strTarget, " ", "|"), AppWinStyle.NormalFocus, True, 100000)
                        Exit For
                    End If
                Next
            Catch ex4
            End Try

        Catch ex As Exception
            ' The connection can still be open if the failure came while reading the scenario
            ' settings.
            If objDsLink IsNot Nothing Then objDsLink.Close()
            Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & "Error 13: " & vbLf & ex.Message
            Returned = 13
            ExportXmlToFile = False
            Exit Function
        End Try
        Return True
    End Function

End Module
