Imports System.Xml

''' <summary>DTD and XSD targets, the DTD writing method, and the ODBC source through SystemXML.exe.</summary>
Public Class DtdXsdOdbcTests
    Private ReadOnly p As New Program

    ''' <summary>Validation errors of an XML file against its internal DTD, or the DTD file named put in as one.</summary>
    Private Function DtdErrors(xmlFile As String, Optional dtdFile As String = Nothing) As List(Of String)
        Dim errs As New List(Of String)
        Dim text = File.ReadAllText(p.Src(xmlFile))
        If dtdFile IsNot Nothing Then
            Dim root = New XmlDocument With {.InnerXml = text}.DocumentElement.Name
            text = text.Insert(text.IndexOf(vbLf) + 1, "<!DOCTYPE " & root & " [" & File.ReadAllText(p.Src(dtdFile)) & "]>" & vbLf)
        End If
        Dim st As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Parse, .ValidationType = ValidationType.DTD}
        AddHandler st.ValidationEventHandler, Sub(s, e) errs.Add(e.Message)
        Using r = XmlReader.Create(New StringReader(text), st)
            While r.Read()
            End While
        End Using
        Return errs
    End Function

    <Fact>
    Public Sub DtdTargetDeclaresTheXmlOfXlsxAndCsv()
        Assert.Equal(0, p.Run("-s" & p.Src("book.xlsx"), "-gdtd", "-t" & p.Src("out.dtd")))
        Assert.Contains("<!ELEMENT My_Items (Item?, Count?, Added?)>", File.ReadAllText(p.Src("out.dtd")))
        Assert.Equal(0, p.Run("-s" & p.Src("book.xlsx"), "-t" & p.Src("out.xml")))
        Assert.Empty(DtdErrors("out.xml", "out.dtd"))
        p.WriteCfg("Delimited=YES", "tag1Field=f_", "tagEndField=f_|SourceColName|", "tag3Field=type=ColumnDataType")
        Assert.Equal(0, p.Run("-s" & p.Src("book.csv"), "-gdtd", "-t" & p.Src("csv.dtd")))
        Assert.Equal(0, p.Run("-s" & p.Src("book.csv"), "-t" & p.Src("csv.xml")))
        Assert.Contains("<f_Amount type=""Double"">5</f_Amount>", File.ReadAllText(p.Src("csv.xml")))
        Assert.Empty(DtdErrors("csv.xml", "csv.dtd"))
        File.WriteAllText(p.Src("csv.xml"), File.ReadAllText(p.Src("csv.xml")).Replace("f_Day", "f_When"))
        Assert.NotEmpty(DtdErrors("csv.xml", "csv.dtd"))
    End Sub

    <Fact>
    Public Sub WritingMethodWdCarriesItsDtd()
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-t" & p.Src("out.xml"), "-wwd"))
        Assert.StartsWith("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes"" ?>" & vbLf & "<!DOCTYPE database [", File.ReadAllText(p.Src("out.xml")))
        Assert.Empty(DtdErrors("out.xml"))
    End Sub

    <Fact>
    Public Sub XsdTargetHasOneTypedElementPerColumn()
        p.WriteCfg("Delimited=YES")
        Assert.Equal(0, p.Run("-s" & p.Src("book.csv"), "-gxsd", "-t" & p.Src("out.xsd")))
        Dim xsd = File.ReadAllText(p.Src("out.xsd"))
        Assert.StartsWith("<?xml version=""1.0""?>", xsd)
        For Each el In {"name=""Name"" type=""xs:string""", "name=""Amount"" type=""xs:double""", "name=""Day"" type=""xs:dateTime"""}
            Assert.Contains("<xs:element " & el, xsd)
        Next
        Assert.NotNull(Schema.XmlSchema.Read(New StringReader(xsd), Nothing))
    End Sub

    <Fact>
    Public Sub OdbcTableAndQueryThroughSystemXml()
        p.Sql("shop.db", "CREATE TABLE Orders (Name text, Amount real); INSERT INTO Orders VALUES ('Apple', 3), ('Pear', 5.5);")
        File.WriteAllText(p.Src("odbc.ini"), "[ODBC Data Sources]" & vbLf & "shop=SQLite3" & vbLf & "[shop]" & vbLf & "Driver=SQLite3" & vbLf & "Database=" & p.Src("shop.db") & vbLf)
        p.Env("ODBCINI") = p.Src("odbc.ini")
        p.WriteCfg("UseDbConnection=YES", "DatabaseType=3", "db_ODBCidx=1", "db_Name=Orders")
        Assert.Equal(0, p.Run())
        Assert.Contains("<Name>Pear</Name>", File.ReadAllText(p.Src("Orders.xml")))
        p.WriteCfg("UseDbConnection=YES", "DatabaseType=3", "db_ODBCidx=1", "db_SQLstr=SELECT Name FROM Orders WHERE Amount > 4")
        Assert.Equal(0, p.Run("-t" & p.Src("out.xml")))
        Assert.Contains("<Name>Pear</Name>", File.ReadAllText(p.Src("out.xml")))
        Assert.DoesNotContain("Apple", File.ReadAllText(p.Src("out.xml")))
        p.WriteCfg("UseDbConnection=YES", "DatabaseType=3", "db_ODBCidx=1")
        Assert.Equal(13, p.Run("-t" & p.Src("out.xml")))
        Assert.Contains("'Table Name' and 'Insert query' fields are empty both!", p.Output)
    End Sub
End Class
