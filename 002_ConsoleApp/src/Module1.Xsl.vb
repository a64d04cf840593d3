' Builds one XSLT stylesheet that renders every table named in tblNames as rows of a single HTML
' table, then writes it to xslFilePath. Each table index appends a fragment to xslText. The first
' fragment also opens the stylesheet, the root template and the HTML table. The last fragment
' closes them and, when ReplaceChrMnemCode is YES, adds a recursive named template. Columns come
' from the loaded DataTable, or in scenario mode from ScnrSets rows read over OLE DB, whose Lvl
' values drive nested for-each blocks. Failures are reported through ErrStr and Returned = 6, not
' through the return value.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports System.Data.OleDb

Partial Module Module1

    Private Function GenerateXslFile(ByVal xslFilePath As String) As Boolean

        Dim fileNumber As Integer = FreeFile()
        Dim column As DataColumn
        Dim sourceTable As DataTable
        Dim i As Integer
        Dim tableIndex As Integer
        Dim xsl As String
        Dim encodedName As String
        Dim fieldPath As String

        ' With no tables nothing is written and the result is False. This is the only False
        ' return; a failure caught later still ends in True.
        If iAllLast = 0 Then Return False

        Dim xslText, forEachLine As String
        Dim command As OleDbCommand
        Dim connection As OleDbConnection
        Dim adapter As OleDbDataAdapter
        Dim dataSet As DataSet
        Dim columnPos, j, level As Integer
        Dim row As DataRow
        Dim subTagName As String
        Dim scenarioTable As DataTable
        Dim sql As String
        Dim prevLevel As Integer
        Dim killError As Exception
        Dim ex As Exception

        Try

            ' Each pass builds one table's fragment. The prologue is emitted only at index 0 and
            ' the epilogue only at the last index, so with a single table both land in the same
            ' fragment.
            For tableIndex = 0 To iAllLast - 1

                ' SheetName is module state set before GetATable runs. It is read again later by
                ' the scenario query and the ExportMode rename, so it must stay current for the
                ' whole pass.
                SheetName = tblNames(tableIndex)

                GetATable()

                sourceTable = dsAll.Tables(SheetName)

                encodedName = XmlConvert.EncodeName(SheetName)

                ' xsl holds only this table's fragment, so the ExportMode 2 renaming at the end of
                ' the pass touches this table's text and nothing already in xslText.
                xsl = ""

                If tableIndex = 0 Then
                    ' The stylesheet header, the template matching "/", and the opening center and
                    ' table tags are emitted once. Their closing tags are emitted only when
                    ' tableIndex reaches iAllLast - 1.
                    xsl = xsl & "<xsl:stylesheet version=" & Chr(34) & "1.0" & Chr(34) & " xmlns:xsl=" & Chr(34) & "http://www.w3.org/1999/XSL/Transform" & Chr(34) & ">" & vbLf
                    xsl = xsl & "<xsl:output method=" & Chr(34) & "xml" & Chr(34) & " version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " indent=" & Chr(34) & "yes" & Chr(34) & "/>" & vbLf
                    xsl = xsl & "<xsl:template match=" & Chr(34) & "/" & Chr(34) & ">" & vbLf
                    xsl = xsl & "<center>" & vbLf
                    ' The Parameters values are inserted verbatim into quoted attributes, so they
                    ' must not contain double quotes or markup characters.
                    xsl = xsl & "<table  bgcolor=" & Chr(34) & Parameters.BgClr & Chr(34) & " border=" & Chr(34) & Parameters.BorderW & Chr(34) & " bordercolor=" & _
                    Chr(34) & Parameters.BorderClr & Chr(34) & " bordercolorlight=" & Chr(34) & Parameters.BorderClrLgt & Chr(34) & " bordercolordark=" & _
                    Chr(34) & Parameters.BorderClrDrk & Chr(34) & " cellpadding=" & Chr(34) & Parameters.CellP & Chr(34) & " cellspacing=" & Chr(34) & Parameters.CellS & Chr(34) & ">" & vbLf

                End If

                SourceTableName = SheetName
                ' In WS writing mode the for-each path is rooted at /NewDataSet. Otherwise it
                ' starts directly with the tag segments appended below.
                Dim forEachStart As String = "<xsl:for-each select=" & Chr(34) & VB.IIf(Parameters.WritingMethod = "WS", "/NewDataSet", "")
                Dim skipDbTag As Integer
                ' The first path segment is dropped only when RidDBtags is YES and there is
                ' exactly one table. For example, with iAllLast = 2 the segment is kept even if
                ' RidDBtags is YES.
                If Parameters.RidDBtags = "YES" AndAlso iAllLast = 1 Then
                    skipDbTag = 1
                Else
                    skipDbTag = 0
                End If
                ' VB.IIf evaluates both branches, so BuildTagClose(1, 0) is called even when
                ' skipDbTag discards its result. The second segment receives tableIndex + 1, so
                ' the first table passes 1.
                forEachLine = forEachStart & VB.IIf(skipDbTag, "", "/" & BuildTagClose(1, 0)) & "/" & BuildTagClose(2, tableIndex + 1) & "/" & BuildTagClose(3, 0) & Chr(34) & ">" & vbLf

                xsl = xsl & forEachLine

                ' In scenario mode the cells, their order and their nesting come from ScnrSets
                ' rows for this file and table, not from the DataTable's columns.
                If Parameters.Scenario = "YES" Then
                    dataSet = New DataSet()

                    connection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" _
                    & "Data Source=" & Parameters.TableSettings)

                    connection.Open()

                    adapter = New OleDbDataAdapter
                    With adapter
                        ' Mapping the adapter's default result name "Table" to "ScnrSets" is what
                        ' lets dataSet.Tables("ScnrSets") find the filled rows.
                        .TableMappings.Add("Table", "ScnrSets")
                    End With

                    ' OLE DB matches ? placeholders by position, not by name. The fileName
                    ' parameter must therefore be added before tableName, and ColIdx fixes the
                    ' column order used by every loop below.
                    sql = "Select * from ScnrSets where fileName=? and tableName=? order by ColIdx"

                    command = New OleDbCommand(sql, connection)
                    command.CommandType = CommandType.Text
                    ' If(…, String.Empty) turns a Nothing path into an empty string, so the
                    ' parameter always carries a value.
                    command.Parameters.AddWithValue("@fileName", If(strPath, String.Empty))
                    ' Single quotes in the sheet name are swapped for double quotes before
                    ' matching tableName, so stored names must use that same form.
                    command.Parameters.AddWithValue("@tableName", If(VB.Replace(SheetName, "'", Chr(34)), String.Empty))
                    adapter.SelectCommand = command
                    adapter.Fill(dataSet)
                    adapter.Dispose()
                    adapter = Nothing
                    command.Cancel()

                    scenarioTable = dataSet.Tables("ScnrSets")

                    dataSet.Dispose()
                    connection.Close()

                    ' This outer row is closed only after both xsl:choose blocks, just before the
                    ' table's for-each ends.
                    xsl = xsl & "<tr>" & vbLf & vbLf

                    ' RowPos is 1 for odd-numbered nodes and 0 for even ones. For example, the
                    ' third node gives 3 mod 2 = 1 and takes the odd-row styles below.
                    xsl = xsl & "<xsl:variable name=" & Chr(34) & "RowPos" & Chr(34) & " select=" & Chr(34) & "position() mod 2" & Chr(34) & "/>" & vbLf
                    xsl = xsl & "<xsl:choose>" & vbLf
                    ' Header cells are written only while the first node is current, so the titles
                    ' appear once per table, inside that iteration's output.
                    xsl = xsl & vbTab & "<xsl:when test=" & Chr(34) & "position() = 1" & Chr(34) & ">" & vbLf
                    xsl = xsl & vbTab & "<tr>" & vbLf

                    For Each row In scenarioTable.Rows

                        xsl = xsl & vbTab & vbTab & "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                " align=" & Chr(34) & "left" & Chr(34) & _
                                " STYLE=" & Chr(34) & "font-family: " & _
                                Parameters.TitleFont & _
                                "; font-size: " & Parameters.TitleSize & _
                                "pt; background-color: " & Parameters.TitleBClr & _
                                "; color: " & Parameters.TitleFClr & Chr(34) & ">" & vbLf

                        ' TitleStyle is matched case-insensitively on the substrings BOLD and
                        ' ITALIC. For example, "Bold Italic" yields <B><I>name</I></B>, which
                        ' closes in reverse order. When bNeedRevised is set, the "_fielD_" marker
                        ' is removed from the shown name.
                        xsl = xsl + vbTab & vbTab & vbTab + _
                                VB.IIf(InStr(UCase(Parameters.TitleStyle), "BOLD") > 0, "<B>", "") + _
                                VB.IIf(InStr(UCase(Parameters.TitleStyle), "ITALIC") > 0, "<I>", "") + _
                                VB.IIf(bNeedRevised, Replace(row("TagName").ToString, "_fielD_", ""), row("TagName").ToString) + _
                                VB.IIf(InStr(UCase(Parameters.TitleStyle), "ITALIC") > 0, "</I>", "") + _
                                VB.IIf(InStr(UCase(Parameters.TitleStyle), "BOLD") > 0, "</B>", "") + vbLf

                        xsl = xsl & vbTab & vbTab & "</td>" & vbLf

                    Next

                    xsl = xsl & vbTab & "</tr>" & vbLf

                    xsl = xsl & vbTab & "</xsl:when>" & vbLf

                    xsl = xsl & "</xsl:choose>" & vbLf & vbLf

                    xsl = xsl & "<xsl:choose>" & vbLf

                    ' Pass i = 1 builds the $RowPos = 1 branch with the Odd* settings, and pass i
                    ' = 2 the $RowPos = 0 branch with the Even* settings. The markup structure of
                    ' both branches is identical.
                    For i = 1 To 2

                        ' prevLevel and columnPos are reset on each pass so that both branches
                        ' rebuild the same nesting, starting from depth 1 and column 1.
                        prevLevel = 1
                        columnPos = 1

                        xsl = xsl + vbTab & "<xsl:when test=" & Chr(34) & "$RowPos = " & VB.IIf(i = 1, "1", "0") & Chr(34) & ">" & vbLf

                        For Each row In scenarioTable.Rows

                            ' $ and ' are removed, & becomes " AND ", # becomes "No" and @ becomes
                            ' " at ", then the result is name-encoded. For example, "A&B" becomes
                            ' "A AND B", which encodes to A_x0020_AND_x0020_B and later becomes
                            ' A_AND_B once _x0020_ is replaced for the whole stylesheet.
                            subTagName = XmlConvert.EncodeName(VB.Replace(VB.Replace(VB.Replace(VB.Replace(VB.Replace(row("SubTagName").ToString, "$", ""), "'", ""), "&", " AND "), "#", "No"), "@", " at "))

                            ' The depth from GetLevel is compared with the previous row's depth to
                            ' choose whether to open a nested block, climb back out, or start a
                            ' sibling block.
                            level = GetLevel(row("Lvl").ToString)

                            If prevLevel < level Then

                                ' Going deeper pads the current row with empty cells from
                                ' columnPos to the row count, then opens a nested for-each and a
                                ' new row. For example, at column 3 of 5 rows, cells 3 to 5 give
                                ' three empty cells.
                                For j = columnPos To scenarioTable.Rows.Count
                                    xsl = xsl & vbTab & vbTab & "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                            " align=" & Chr(34) & "left" & Chr(34) & _
                                            " STYLE=" & Chr(34) & "font-family: " & _
                                            VB.IIf(i = 1, Parameters.OddFont, Parameters.EvenFont) & _
                                            "; font-size: " & VB.IIf(i = 1, Parameters.OddSize, Parameters.EvenSize) & _
                                            "pt; background-color: " & VB.IIf(i = 1, Parameters.OddBClr & "; color: " & Parameters.OddFClr, Parameters.EvenBClr & "; color: " & Parameters.EvenFClr) & Chr(34) & "></td>" & vbLf
                                Next

                                ' When RowFlag is true and RowsTagName is not empty, the path is
                                ' prefixed with RowsTagName/. An empty SubTagName falls back to
                                ' "SubTag" plus the depth, for example SubTag2.
                                xsl = xsl & vbTab & vbTab & "<xsl:for-each select=" & Chr(34) & VB.IIf(row("RowFlag") And row("RowsTagName").ToString <> String.Empty, row("RowsTagName").ToString & "/", "") & VB.IIf(row("SubTagName").ToString = String.Empty, "SubTag" & CStr(level), subTagName) & Chr(34) & ">" & vbLf

                                xsl = xsl & vbTab & vbTab & "<tr>" & vbLf

                                ' The new row first gets columnPos - 1 empty cells, so this field
                                ' sits under its own header. At column 3 that means two leading
                                ' empty cells.
                                For j = 1 To columnPos - 1
                                    xsl = xsl & vbTab & vbTab & "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                            " align=" & Chr(34) & "left" & Chr(34) & _
                                            " STYLE=" & Chr(34) & "font-family: " & _
                                            VB.IIf(i = 1, Parameters.OddFont, Parameters.EvenFont) & _
                                            "; font-size: " & VB.IIf(i = 1, Parameters.OddSize, Parameters.EvenSize) & _
                                            "pt; background-color: " & VB.IIf(i = 1, Parameters.OddBClr & "; color: " & Parameters.OddFClr, Parameters.EvenBClr & "; color: " & Parameters.EvenFClr) & Chr(34) & "></td>" & vbLf
                                Next

                            ElseIf prevLevel > level Then

                                ' Climbing to a shallower depth first pads out the current row,
                                ' the same way as going deeper.
                                For j = columnPos To scenarioTable.Rows.Count
                                    xsl = xsl & vbTab & vbTab & "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                            " align=" & Chr(34) & "left" & Chr(34) & _
                                            " STYLE=" & Chr(34) & "font-family: " & _
                                            VB.IIf(i = 1, Parameters.OddFont, Parameters.EvenFont) & _
                                            "; font-size: " & VB.IIf(i = 1, Parameters.OddSize, Parameters.EvenSize) & _
                                            "pt; background-color: " & VB.IIf(i = 1, Parameters.OddBClr & "; color: " & Parameters.OddFClr, Parameters.EvenBClr & "; color: " & Parameters.EvenFClr) & Chr(34) & "></td>" & vbLf
                                Next

                                ' One </tr></xsl:for-each> pair is emitted per level climbed. For
                                ' example, prevLevel 3 and level 1 run j = 2 and 3, giving two
                                ' pairs.
                                For j = level + 1 To prevLevel
                                    xsl = xsl & vbTab & vbTab & "</tr>" & vbLf
                                    xsl = xsl & vbTab & vbTab & "</xsl:for-each>" & vbLf
                                Next

                                ' Leading empty cells for columns 1 to columnPos - 1 are written
                                ' into the enclosing row, so the cell that follows keeps its
                                ' column position.
                                For j = 1 To columnPos - 1
                                    xsl = xsl & vbTab & vbTab & "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                            " align=" & Chr(34) & "left" & Chr(34) & _
                                            " STYLE=" & Chr(34) & "font-family: " & _
                                            VB.IIf(i = 1, Parameters.OddFont, Parameters.EvenFont) & _
                                            "; font-size: " & VB.IIf(i = 1, Parameters.OddSize, Parameters.EvenSize) & _
                                            "pt; background-color: " & VB.IIf(i = 1, Parameters.OddBClr & "; color: " & Parameters.OddFClr, Parameters.EvenBClr & "; color: " & Parameters.EvenFClr) & Chr(34) & "></td>" & vbLf
                                Next

                            ElseIf subTagName <> String.Empty Then

                                ' At the same depth, a non-empty sub tag closes the current row
                                ' and for-each and opens a sibling for-each at that depth. At the
                                ' same depth with an empty sub tag, the cell simply joins the
                                ' current row.
                                For j = columnPos To scenarioTable.Rows.Count
                                    xsl = xsl & vbTab & vbTab & "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                            " align=" & Chr(34) & "left" & Chr(34) & _
                                            " STYLE=" & Chr(34) & "font-family: " & _
                                            VB.IIf(i = 1, Parameters.OddFont, Parameters.EvenFont) & _
                                            "; font-size: " & VB.IIf(i = 1, Parameters.OddSize, Parameters.EvenSize) & _
                                            "pt; background-color: " & VB.IIf(i = 1, Parameters.OddBClr & "; color: " & Parameters.OddFClr, Parameters.EvenBClr & "; color: " & Parameters.EvenFClr) & Chr(34) & "></td>" & vbLf
                                Next

                                xsl = xsl & vbTab & vbTab & "</tr>" & vbLf
                                xsl = xsl & vbTab & vbTab & "</xsl:for-each>" & vbLf

                                xsl = xsl & vbTab & vbTab & "<xsl:for-each select=" & Chr(34) & VB.IIf(row("RowFlag") And row("RowsTagName").ToString <> String.Empty, row("RowsTagName").ToString & "/", "") & VB.IIf(row("SubTagName").ToString = String.Empty, "SubTag" & CStr(level), subTagName) & Chr(34) & ">" & vbLf

                                xsl = xsl & vbTab & vbTab & "<tr>" & vbLf

                                For j = 1 To columnPos - 1
                                    xsl = xsl & vbTab & vbTab & "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                            " align=" & Chr(34) & "left" & Chr(34) & _
                                            " STYLE=" & Chr(34) & "font-family: " & _
                                            VB.IIf(i = 1, Parameters.OddFont, Parameters.EvenFont) & _
                                            "; font-size: " & VB.IIf(i = 1, Parameters.OddSize, Parameters.EvenSize) & _
                                            "pt; background-color: " & VB.IIf(i = 1, Parameters.OddBClr & "; color: " & Parameters.OddFClr, Parameters.EvenBClr & "; color: " & Parameters.EvenFClr) & Chr(34) & "></td>" & vbLf
                                Next

                            End If

                            ' encodedName is reused here for the field name: "_fielD_" is stripped
                            ' when bNeedRevised is set, then the name is encoded so it is a valid
                            ' XPath step.
                            encodedName = XmlConvert.EncodeName(VB.IIf(bNeedRevised, Replace(row("TagName").ToString, "_fielD_", ""), row("TagName").ToString))

                            xsl = xsl & vbTab & vbTab & "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                    " align=" & Chr(34) & "left" & Chr(34) & _
                                    " STYLE=" & Chr(34) & "font-family: " & _
                                    VB.IIf(i = 1, Parameters.OddFont, Parameters.EvenFont) & _
                                    "; font-size: " & VB.IIf(i = 1, Parameters.OddSize, Parameters.EvenSize) & _
                                    "pt; background-color: " & VB.IIf(i = 1, Parameters.OddBClr & "; color: " & Parameters.OddFClr, Parameters.EvenBClr & "; color: " & Parameters.EvenFClr) & Chr(34) & ">" & vbLf

                            ' ITALIC opens before BOLD here and closes after it below, so the tags
                            ' nest properly. This is the reverse of the order used in the header
                            ' cells.
                            xsl = xsl + _
                                    VB.IIf(InStr(UCase(VB.IIf(i = 1, Parameters.OddStyle, Parameters.EvenStyle)), "ITALIC") > 0, "<I>", "") + _
                                    VB.IIf(InStr(UCase(VB.IIf(i = 1, Parameters.OddStyle, Parameters.EvenStyle)), "BOLD") > 0, "<B>", "")

                            ' The select is relative, so it reads a child of whichever for-each is
                            ' innermost at this point in the output.
                            xsl = xsl & vbTab & vbTab & vbTab & "<xsl:value-of select=" & Chr(34) & encodedName & Chr(34) & "/>"

                            xsl = xsl + _
                                    VB.IIf(InStr(UCase(VB.IIf(i = 1, Parameters.OddStyle, Parameters.EvenStyle)), "BOLD") > 0, "</B>", "") + _
                                    VB.IIf(InStr(UCase(VB.IIf(i = 1, Parameters.OddStyle, Parameters.EvenStyle)), "ITALIC") > 0, "</I>", "") + vbLf

                            xsl = xsl & vbTab & vbTab & "</td>" & vbLf

                            ' Both counters advance on every row. columnPos therefore counts the
                            ' ScnrSets rows processed so far, and every padding loop runs up to
                            ' Rows.Count.
                            prevLevel = level

                            columnPos = columnPos + 1

                        Next

                        ' After the last row, any still-open nested blocks are closed. Depth 1 is
                        ' the table's outer for-each, which is closed separately, so prevLevel - 1
                        ' pairs are emitted.
                        For j = 1 To prevLevel - 1
                            xsl = xsl & vbTab & vbTab & "</tr>" & vbLf
                            xsl = xsl & vbTab & vbTab & "</xsl:for-each>" & vbLf
                        Next

                        xsl = xsl & vbTab + "</xsl:when>" & vbLf

                    Next

                    xsl = xsl & "</xsl:choose>" & vbLf & vbLf

                    xsl = xsl & "</tr>" & vbLf

                    xsl = xsl & "</xsl:for-each>" & vbLf

                Else

                    ' Without scenario mode the layout is flat: one header cell and one value cell
                    ' per DataColumn, using the same first-node header and odd/even structure.
                    xsl = xsl & vbTab & "<tr>" & vbLf

                    xsl = xsl & vbTab & "<xsl:variable name=" & Chr(34) & "RowPos" & Chr(34) & " select=" & Chr(34) & "position() mod 2" & Chr(34) & "/>" & vbLf

                    xsl = xsl & vbTab & "<xsl:choose>" & vbLf
                    xsl = xsl & vbTab & vbTab & "<xsl:when test=" & Chr(34) & "position() = 1" & Chr(34) & ">" & vbLf

                    xsl = xsl & vbTab & "<tr>" & vbLf

                    For Each column In sourceTable.Columns

                        xsl = xsl & vbTab & vbTab + "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                " align=" & Chr(34) & "left" & Chr(34) & _
                                " STYLE=" & Chr(34) & "font-family: " & _
                                Parameters.TitleFont & _
                                "; font-size: " & Parameters.TitleSize & _
                                "pt; background-color: " & Parameters.TitleBClr & _
                                "; color: " & Parameters.TitleFClr & Chr(34) & ">" & vbLf

                        ' Header text is the column name, with "_fielD_" removed when bNeedRevised
                        ' is set.
                        xsl = xsl + _
                                VB.IIf(InStr(UCase(Parameters.TitleStyle), "BOLD") > 0, "<B>", "") + _
                                VB.IIf(InStr(UCase(Parameters.TitleStyle), "ITALIC") > 0, "<I>", "") + _
                                VB.IIf(bNeedRevised, Replace(column.ColumnName, "_fielD_", ""), column.ColumnName) + _
                                VB.IIf(InStr(UCase(Parameters.TitleStyle), "ITALIC") > 0, "</I>", "") + _
                                VB.IIf(InStr(UCase(Parameters.TitleStyle), "BOLD") > 0, "</B>", "")

                        xsl = xsl & vbTab & vbTab & "</td>" & vbLf

                    Next

                    xsl = xsl & vbTab + "</tr>" + vbLf

                    xsl = xsl + vbTab + "</xsl:when>" + vbLf

                    xsl = xsl & vbTab & "</xsl:choose>" & vbLf

                    xsl = xsl & "<xsl:choose>" & vbLf

                    For i = 1 To 2
                        xsl = xsl & vbTab & "<xsl:when test=" & Chr(34) & "$RowPos = " & VB.IIf(i = 1, "1", "0") & Chr(34) & ">" & vbLf

                        For Each column In sourceTable.Columns

                            ' MappingMethod "A" reads the field as an attribute (@name); any other
                            ' value reads it as a child element.
                            fieldPath = VB.IIf(Parameters.MappingMethod = "A", "@", "") & XmlConvert.EncodeName(VB.IIf(bNeedRevised, Replace(column.ColumnName, "_fielD_", ""), column.ColumnName)) & vbLf

                            xsl = xsl & vbTab & vbTab & "<td vAlign=" & Chr(34) & "top" & Chr(34) & _
                                    " align=" & Chr(34) & "left" & Chr(34) & _
                                    " STYLE=" & Chr(34) & "font-family: " & _
                                    VB.IIf(i = 1, Parameters.OddFont, Parameters.EvenFont) & _
                                    "; font-size: " & VB.IIf(i = 1, Parameters.OddSize, Parameters.EvenSize) & _
                                    "pt; background-color: " & VB.IIf(i = 1, Parameters.OddBClr & "; color: " & Parameters.OddFClr, Parameters.EvenBClr & "; color: " & Parameters.EvenFClr) & Chr(34) & ">" & _
                                    vbLf

                            xsl = xsl + _
                                    VB.IIf(InStr(UCase(VB.IIf(i = 1, Parameters.OddStyle, Parameters.EvenStyle)), "ITALIC") > 0, "<I>", "")

                            xsl = xsl + VB.IIf(InStr(UCase(VB.IIf(i = 1, Parameters.OddStyle, Parameters.EvenStyle)), "BOLD") > 0, "<B>", "")

                            ' Values containing "_x0" are sent through the ReplaceChrMnemCode
                            ' template, and all others go to the plain value-of in xsl:otherwise.
                            ' The closing tags after the value-of must stay paired with these
                            ' opening tags.
                            If Parameters.ReplaceChrMnemCode = "YES" Then
                                xsl = xsl & vbTab & vbTab & "<xsl:choose>" & vbLf
                                xsl = xsl & vbTab & vbTab & "<xsl:when test=" & Chr(34) & "contains(" & fieldPath & ",'_x0')" & Chr(34) & ">" & vbLf
                                xsl = xsl & vbTab & vbTab & "<xsl:call-template name=" & Chr(34) & "ReplaceChrMnemCode" & Chr(34) & ">" & vbLf
                                xsl = xsl & vbTab & vbTab & "<xsl:with-param name=" & Chr(34) & "String" & Chr(34) & " select=" & Chr(34) & fieldPath & Chr(34) & "/>" & vbLf
                                ' Str-1 starts as the empty XPath string, so nothing is printed
                                ' before the first character.
                                xsl = xsl & vbTab & vbTab & "<xsl:with-param name=" & Chr(34) & "Str-1" & Chr(34) & " select=" & Chr(34) & "''" & Chr(34) & "/>" & vbLf
                                xsl = xsl & vbTab & vbTab & "</xsl:call-template>" & vbLf
                                xsl = xsl + vbTab + vbTab + "</xsl:when>" + vbLf
                                xsl = xsl & vbTab & vbTab & "<xsl:otherwise>" & vbLf
                            End If

                            xsl = xsl & vbTab & vbTab & "<xsl:value-of select=" & Chr(34) & fieldPath & Chr(34) & "/>" & vbLf

                            If Parameters.ReplaceChrMnemCode = "YES" Then
                                xsl = xsl & vbTab & vbTab & "</xsl:otherwise>" & vbLf
                                xsl = xsl & vbTab & vbTab & "</xsl:choose>" & vbLf
                            End If

                            xsl = xsl + _
                                    VB.IIf(InStr(UCase(VB.IIf(i = 1, Parameters.OddStyle, Parameters.EvenStyle)), "BOLD") > 0, "</B>", "") + _
                                    VB.IIf(InStr(UCase(VB.IIf(i = 1, Parameters.OddStyle, Parameters.EvenStyle)), "ITALIC") > 0, "</I>", "")

                            xsl = xsl & vbTab & vbTab & "</td>" & vbLf

                        Next

                        xsl = xsl & vbTab + "</xsl:when>" + vbLf

                    Next

                    xsl = xsl & "</xsl:choose>" & vbLf

                    xsl = xsl & "</tr>" & vbLf

                    xsl = xsl & "</xsl:for-each>" & vbLf
                End If

                ' The last table closes the HTML table, center and root template. The named
                ' template is then added as a sibling at stylesheet level.
                If tableIndex = iAllLast - 1 Then
                    xsl = xsl & "</table>" & vbLf
                    xsl = xsl & "</center>" & vbLf
                    xsl = xsl & "</xsl:template>" & vbLf & vbLf

                    If Parameters.ReplaceChrMnemCode = "YES" Then

                        ' The template walks String. When String starts with _x0, it takes seven
                        ' characters as MnemCode (for example _x0041_), prints Str-1 and the
                        ' matching character, then recurses on the rest. Otherwise it prints Str-1
                        ' and recurses from the second character, carrying the first one in Str-1.
                        ' Tracing "ab_x0041_" prints "", then "a", then "b" followed by A, then
                        ' the empty remainder, giving "abA".
                        xsl = xsl & "<xsl:template name=" & Chr(34) & "ReplaceChrMnemCode" & Chr(34) & ">"
                        xsl = xsl & "<xsl:param name=" & Chr(34) & "String" & Chr(34) & "/>"
                        xsl = xsl & "<xsl:param name=" & Chr(34) & "Str-1" & Chr(34) & "/>"
                        xsl = xsl & "<xsl:choose>"
                        xsl = xsl & "<xsl:when test=" & Chr(34) & "contains($String, '_x0')" & Chr(34) & ">"
                        xsl = xsl & "<xsl:choose>"
                        xsl = xsl & "<xsl:when test=" & Chr(34) & "starts-with($String, '_x0')" & Chr(34) & ">"
                        xsl = xsl & "<xsl:variable name=" & Chr(34) & "MnemCode" & Chr(34) & " select=" & Chr(34) & "substring($String, 1, 7)" & Chr(34) & "/>"
                        xsl = xsl & "<xsl:value-of select=" & Chr(34) & "$Str-1" & Chr(34) & "/>"
                        xsl = xsl & "<xsl:value-of select=" & Chr(34) & "substring-before($String, $MnemCode)" & Chr(34) & "/>"
                        xsl = xsl & "<xsl:choose>"

                        ' Emits one when branch for each hexadecimal mnemonic number from 0020 to
                        ' 00FF, and each writes the character of that number: 0020 becomes &#32;,
                        ' a space, and 0041 &#65;, an A. Lower numbers are control characters,
                        ' most of which an XML file cannot hold even as a reference. Inside
                        ' xsl:choose the first matching when wins, so the order of the branches
                        ' counts.
                        For i = 32 To 255
                            xsl = xsl & "<xsl:when test=" & Chr(34) & "contains($MnemCode, '" & Hex(i).PadLeft(4, "0"c) & "')" & Chr(34) & ">"
                            xsl = xsl & "&#" & Trim(CStr(i)) & ";"
                            xsl = xsl & "</xsl:when>"
                        Next i

                        xsl = xsl & "</xsl:choose>"
                        ' Str-1 is omitted here, so it falls back to an empty value, because the
                        ' pending character was already printed above.
                        xsl = xsl & "<xsl:call-template name=" & Chr(34) & "ReplaceChrMnemCode" & Chr(34) & ">"
                        xsl = xsl & "<xsl:with-param name=" & Chr(34) & "String" & Chr(34) & " select=" & Chr(34) & "substring-after($String, $MnemCode)" & Chr(34) & "/>"
                        xsl = xsl & "</xsl:call-template>"
                        xsl = xsl & "</xsl:when>"
                        xsl = xsl & "<xsl:otherwise>"
                        xsl = xsl & "<xsl:value-of select=" & Chr(34) & "$Str-1" & Chr(34) & "/>"
                        xsl = xsl & "<xsl:call-template name=" & Chr(34) & "ReplaceChrMnemCode" & Chr(34) & ">"
                        xsl = xsl & "<xsl:with-param name=" & Chr(34) & "String" & Chr(34) & " select=" & Chr(34) & "substring($String, 2)" & Chr(34) & "/>"
                        xsl = xsl & "<xsl:with-param name=" & Chr(34) & "Str-1" & Chr(34) & " select=" & Chr(34) & "substring($String,1, 1)" & Chr(34) & "/>"
                        xsl = xsl & "</xsl:call-template>"
                        xsl = xsl & "</xsl:otherwise>"
                        xsl = xsl & "</xsl:choose>"
                        xsl = xsl & "</xsl:when>"
                        xsl = xsl & "<xsl:otherwise>"
                        ' String no longer contains _x0, so the rest is printed as is. Only the
                        ' final step reaches here, with Str-1 already empty.
                        xsl = xsl & "<xsl:value-of select=" & Chr(34) & "$String" & Chr(34) & "/>"
                        xsl = xsl & "</xsl:otherwise>"
                        xsl = xsl & "</xsl:choose>"
                        xsl = xsl & "</xsl:template>"

                    End If

                    ' The stylesheet close is appended only to the last fragment, so nothing may
                    ' be added to xslText after the loop ends.
                    xsl = xsl & "</xsl:stylesheet>"

                End If

                ' In ExportMode 2, every encoded occurrence of the sheet name in this fragment is
                ' replaced by the encoding of the name without $ and '. For example, the encoded
                ' form of "Sheet1$" becomes "Sheet1".
                If ExportMode = 2 Then xsl = Replace(xsl, XmlConvert.EncodeName(SheetName), XmlConvert.EncodeName(Replace(Replace(SheetName, "$", ""), "'", "")))
                xslText = xslText & xsl

            Next

            ' Encoded spaces become underscores throughout the stylesheet. For example,
            ' First_x0020_Name becomes First_Name, so element names in the data must use the
            ' underscore form.
            xslText = Replace(xslText, "_x0020_", "_")

            'makes the output file
            Try
                ' Deleting the old file comes first because Binary mode does not truncate an
                ' existing file. Any error here, such as the file being missing, is ignored.
                Kill(xslFilePath)
            Catch killError
            End Try
            fileNumber = FreeFile()
            FileOpen(fileNumber, xslFilePath, OpenMode.Binary)
            FilePut(fileNumber, xslText)
            FileClose(fileNumber)

        Catch ex
            ' connection is set only in scenario mode. Closing it here releases it if the failure
            ' happened after Open.
            If connection IsNot Nothing Then connection.Close()
            Console.WriteLine(ex.Message & vbLf & "Exception when creating XSL file")
            ErrStr = ErrStr & vbLf & ex.Message & vbLf & "Error 6: Exception when creating XSL file"
            Returned = 6
        End Try

        ' True is returned even after a caught exception, so callers must check Returned or ErrStr
        ' to detect failure.
        Return True

    End Function

End Module
