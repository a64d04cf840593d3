Imports System.Xml

''' <summary>Conversions to XML: each source kind, table choice, mapping and writing methods, XSL, scenario.</summary>
Public Class ConversionTests
    Private ReadOnly p As New Program

    ''' <summary>
    ''' The text is loaded into an XmlDocument only so that a malformed file throws and fails the
    ''' test. The raw text is returned, so callers make plain substring checks.
    ''' </summary>
    Private Function Xml(Optional name As String = "out.xml") As String
        Dim text = File.ReadAllText(p.Src(name))
        Dim d As New XmlDocument
        d.LoadXml(text)
        Return text
    End Function

    <Fact>
    Public Sub WorkbookXlsxReadDirectlyGivesAllSheets()
        ' The sheet "My Items" holds a space, so its table name is expected quoted as 'My Items$',
        ' while Orders$ stays bare. This matches how the OleDb layer lists sheet names.
        p.WriteCfg("FastXls=yes")
        Assert.Equal(0, p.Run("-s" & p.Src("book.xlsx"), "-t" & p.Src("out.xml")))
        Dim x = Xml()
        Assert.Contains("<table name=""'My Items$'"">", x)
        Assert.Contains("<Item>Bolt</Item>", x)
        Assert.Contains("<table name=""Orders$"">", x)
        Assert.Contains("<Amount>5.5</Amount>", x)
        Assert.Contains("<Day>", x)
        ' Without -t, the output is expected beside the source, as book.xml.
        Assert.Equal(0, p.Run("-s" & p.Src("book.xlsx")))
        Assert.Contains("<Item>Bolt</Item>", File.ReadAllText(p.Src("book.xml")))
    End Sub

    <Fact>
    Public Sub WorkbookXlsGoesThroughTempDatabase()
        Assert.Equal(0, p.Run("-s" & p.Src("book.xls"), "-t" & p.Src("out.xml")))
        Dim x = Xml()
        Assert.Contains("<Name>Pear</Name>", x)
        Assert.Contains("<Count>20</Count>", x)
        ' Without FastXls, the .xls is expected to pass through TEMP_XLS.mdb. The count checks
        ' that the 2 Orders rows are still there after the run.
        Assert.Equal(CLng(2), p.Sql("TEMP_XLS.mdb", "SELECT COUNT(*) FROM Orders"))
        ' wide.xlsx: sheet Wide, header C1 … C256 over the values 1 … 256.
        Assert.Equal(0, p.Run("-s" & p.Src("wide.xlsx"), "-t" & p.Src("out.xml")))
        Assert.Contains("<C254>254</C254>", Xml())
    End Sub

    <Fact>
    Public Sub AccessFileTablesByNumberNameAndBracketedNameDemoTakesTheFirst()
        ' In unlicensed runs, -n picks a table by number, by name, or by a bracketed name split
        ' over two arguments.
        Assert.Equal(0, p.RunUnlicensed("-s" & p.Src("book.mdb"), "-n2", "-t" & p.Src("out.xml")))
        Assert.Contains("<Name>Apple</Name>", Xml())
        Assert.Equal(0, p.RunUnlicensed("-s" & p.Src("book.mdb"), "-nOrders", "-t" & p.Src("out.xml")))
        Assert.Contains("<Amount>5.5</Amount>", Xml())
        Assert.Equal(0, p.RunUnlicensed("-s" & p.Src("book.mdb"), "-n[My", "Items]", "-t" & p.Src("out.xml")))
        Assert.Contains("<Item>Nut</Item>", Xml())
        ' Only the chosen table should be written, so the name Orders must not appear.
        Assert.DoesNotContain("Orders", Xml())
        ' An unlicensed run with -n3 is expected to end with code 3 rather than 0.
        Assert.Equal(3, p.RunUnlicensed("-s" & p.Src("book.mdb"), "-n3", "-t" & p.Src("out.xml")))
        ' The licensed run with the same -n2 is expected to give a different table from the
        ' unlicensed one: Bolt appears and Apple does not.
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n2", "-t" & p.Src("out.xml")))
        Assert.Contains("<Item>Bolt</Item>", Xml())
        Assert.DoesNotContain("Apple", Xml())
    End Sub

    <Fact>
    Public Sub DelimitedCsvAndFixedTextAndWordDocument()
        p.WriteCfg("Delimited=YES", "DelimitedChr=,")
        Assert.Equal(0, p.Run("-s" & p.Src("book.csv"), "-t" & p.Src("out.xml")))
        Assert.Contains("<Name>Apple</Name>", Xml())
        Assert.Contains("<Amount>5</Amount>", Xml())
        Assert.Equal("Text(5)|Double|Date", String.Join("|", From c In {"Name", "Amount", "Day"}
                                                              Select p.Sql("TEMP_XLS.mdb", "SELECT type FROM pragma_table_info('book') WHERE name='" & c & "'")))
        p.WriteCfg("WordWdth=40")
        ' At width 40, each line of fixed.txt fits in one row, so the whole line lands in one
        ' element named after the file.
        Assert.Equal(0, p.Run("-s" & p.Src("fixed.txt"), "-t" & p.Src("out.xml")))
        Assert.Contains("<fixed>Pear 5 2024-02-20</fixed>", Xml())
        Assert.Equal(0, p.Run("-s" & p.Src("memo.doc"), "-t" & p.Src("out.xml")))
        Assert.Contains("<memo>Apple 3 2024-01-15</memo>", Xml())
        ' At width 10 each line wraps into two rows, "Apple 3 " and "2024-01-15".
        p.WriteCfg("WordWdth=10")
        For Each f In {"fixed.txt", "memo.doc"}
            Assert.Equal(0, p.Run("-s" & p.Src(f), "-t" & p.Src("out.xml")))
            ' Two lines, each split into two rows, give the 4 rows counted in the temp table named
            ' after the source file.
            Assert.Equal(CLng(4), p.Sql("TEMP_XLS.mdb", "SELECT COUNT(*) FROM " & Path.GetFileNameWithoutExtension(f)))
        Next
    End Sub

    <Fact>
    Public Sub MappingMethods()
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml"), "-ma"))
        ' Under -ma, the table element takes the table name with its space turned into "_".
        Assert.Contains("<My_Items Item=""Bolt"" Count=""10""", Xml())
        Assert.Equal(0, p.Run("-s" & p.Src("memo.doc"), "-t" & p.Src("out.xml"), "-mr"))
        Assert.Contains("<table name=""memo"" xmlns:xsi=", Xml())
        Assert.Contains("<memo>Pear 5 2024-02-20</memo>", Xml())
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml"), "-mh"))
        Assert.DoesNotContain("Bolt", Xml())
    End Sub

    <Fact>
    Public Sub WritingMethodsAndHeaderSwitch()
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml"), "-wws"))
        Assert.Contains("<xs:element name=""Item""", Xml())
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml"), "-wdg"))
        Assert.Contains("msdata:rowOrder=""1""", Xml())
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml"), "-wtx"))
        Assert.Contains("<column name=""Item"" type=""string"" />", Xml())
        Assert.Contains("<dataset>", Xml())
        ' Without -n, -wtx covers every table, giving 6 column elements across them.
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-t" & p.Src("out.xml"), "-wtx"))
        Assert.Equal(6, Text.RegularExpressions.Regex.Matches(Xml(), "<column ").Count)
        ' With -hno, the header row is treated as data, so its first value "Item" lands in a
        ' column named F1.
        Assert.Equal(0, p.Run("-s" & p.Src("book.xls"), "-t" & p.Src("out.xml"), "-hno"))
        Assert.Contains("<F1>Item</F1>", Xml())
        ' TransX with stored settings for the table: copying them to TempSet (absent here) fails, and says so.
        p.Sql("tx.mdb", "CREATE TABLE Sets (fileName text, tableName text, ColumnName text, Type text, Constant text, Virtual text, Translate_ text, LookUpKey double, Query memo);" &
              "INSERT INTO Sets VALUES ('" & p.Src("book.mdb") & "', '""My Items$""', 'Item', 'string', NULL, NULL, NULL, 1, NULL)")
        p.WriteCfg("SetTransX=YES", "TableSettings=" & p.Src("tx.mdb"))
        ' When TempSet is missing, exit code 11 and the SQLite message in the error file are
        ' expected.
        Assert.Equal(11, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml"), "-wtx"))
        Assert.Contains("no such table: TempSet", p.ErrFile())
    End Sub

    <Fact>
    Public Sub EncodeLowWithoutEmptyTagsLeavesANullOut()
        ' The new Orders row has a NULL second column. With EmptyTags=NO its element is skipped,
        ' so Name is followed directly by Day.
        p.Sql("book.mdb", "INSERT INTO Orders VALUES ('Fig', NULL, '2024-03-01')")
        p.WriteCfg("EncodeLow=YES", "EmptyTags=NO")
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-t" & p.Src("out.xml")))
        Assert.Matches("<Name>Fig</Name>\s*<Day>", Xml())
        Assert.DoesNotContain("Null", Xml())
    End Sub

    <Fact>
    Public Sub XslTemplateBesideTarget()
        ' -lyes writes out.xsl beside out.xml and links it by file name alone in a stylesheet
        ' instruction.
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml"), "-lyes"))
        Assert.Contains("<?xml-stylesheet type=""text/xsl"" href=""out.xsl""?>", Xml())
        Dim xsl As New XmlDocument
        xsl.Load(p.Src("out.xsl"))
        Assert.Contains("Item", xsl.OuterXml)
        ' B_x0041_R holds the _xHHHH_ escape of A. With ReplaceChrMnemCode=YES, the transformed
        ' HTML must show BAR.
        p.Sql("book.mdb", "UPDATE [My Items] SET Item = 'B_x0041_R' WHERE Item = 'Bolt'")
        p.WriteCfg("ReplaceChrMnemCode=YES")
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml"), "-lyes"))
        Dim t As New Xsl.XslCompiledTransform, html As New StringWriter
        t.Load(p.Src("out.xsl"))
        t.Transform(p.Src("out.xml"), Nothing, html)
        Assert.Contains("BAR", html.ToString())
    End Sub

    <Fact>
    Public Sub ScenarioNestsColumnsFromTableSettings()
        ' Two scenario rows for My Items: column 1 at level 1 as Part, and column 2 at level 2 as
        ' Qty, under a detail tag with the suffix " pcs".
        p.Sql("sets.mdb", "CREATE TABLE ScnrSets (fileName Text(255), tableName Text(255), ColIdx Long, Lvl Text(10), Prefix Text(50), Suffix Text(50), ColumnName Text(64), TagName Text(64), SubTagName Text(64), RowsTagName Text(64), RowFlag YesNo, ColDataType Text(20));" &
              "INSERT INTO ScnrSets VALUES ('" & p.Src("book.mdb") & "', 'My Items', 1, '1', '', '', 'Item', 'Part', '', '', 0, 'String'), ('" & p.Src("book.mdb") & "', 'My Items', 2, '2', '', ' pcs', 'Count', 'Qty', 'detail', '', 0, 'Double')")
        p.WriteCfg("Scenario=YES", "TableSettings=" & p.Src("sets.mdb"))
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml")))
        Assert.Matches("<Part>Bolt</Part>\s*<detail>\s*<Qty>10 pcs</Qty>", Xml())
        ' After column 1 gets a prefix and the row for column 2 is removed, the Part value is
        ' expected to carry the prefix.
        p.Sql("sets.mdb", "UPDATE ScnrSets SET Prefix = '#' WHERE ColIdx = 1; DELETE FROM ScnrSets WHERE ColIdx = 2")
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml")))
        Assert.Contains("<Part>#Bolt</Part>", Xml())
    End Sub
End Class
