''' <summary>The helpers the converters rest on: type kinds, Jet names, Excel column letters, levels, tags.</summary>
Public Class RuleTests
    <Fact>
    Public Sub XlsColDataTypeKindsForNetAndOleDbNames()
        Assert.Equal({1, 2, 3, 5, 9, 0}, {"String", "DateTime", "Double", "Boolean", "Decimal", "Object"}.Select(AddressOf ConsoleApp.Module1.XlsColDataType))
        Assert.Equal({1, 2, 3, 3, 6, 7}, {"WVARCHAR", "DATE", "R8", "I4", "UI1", "GUID"}.Select(AddressOf ConsoleApp.Module1.XlsColDataType))
    End Sub

    <Fact>
    Public Sub RightFieldNameColumnNameAndLevel()
        Assert.Equal("Unit_price____", ConsoleApp.Module1.RightFieldName(" Unit price ($)"))
        Assert.Equal("_2nd", ConsoleApp.Module1.RightFieldName("2nd"))
        Assert.Equal(64, ConsoleApp.Module1.RightFieldName(New String("a"c, 80)).Length)
        Assert.Equal("A|Z|AA|IV", String.Join("|", ConsoleApp.Module1.ColumnName(1), ConsoleApp.Module1.ColumnName(26), ConsoleApp.Module1.ColumnName(27), ConsoleApp.Module1.ColumnName(256)))
        Assert.Equal({1, 1, 3}, {"", "0", "3"}.Select(AddressOf ConsoleApp.Module1.GetLevel))
    End Sub

    <Fact>
    Public Sub TagSettingsBuildRecordAndFieldTags()
        Dim p As New Program
        p.WriteCfg("tag1Record=rec", "tag2Record=SourceRecordNumber", "tagEndRecord=rec|SourceRecordNumber", "tag1Field=f_", "tagEndField=f_|SourceColName|", "tag3Field=type=ColumnDataType")
        Assert.Equal(0, p.Run("-s" & p.Src("book.mdb"), "-n1", "-t" & p.Src("out.xml")))
        Dim x = File.ReadAllText(p.Src("out.xml"))
        Assert.Contains("<rec_x0032_>", x)
        Assert.Contains("<f_Item type=""String"">Nut</f_Item>", x)
        Assert.Contains("</rec_x0032_>", x)
        p.WriteCfg("FastXls=yes", "tag1Table=t_", "tagEndTable=t_|SourceTableName", "tag1Record=rec", "tag2Record=SourceRecordNumber", "tagEndRecord=rec|SourceRecordNumber")
        Assert.Equal(0, p.Run("-s" & p.Src("book.xlsx"), "-t" & p.Src("out.xml")))
        x = File.ReadAllText(p.Src("out.xml"))
        Assert.Matches("<t_Orders>\s*<rec_x0031_>\s*<Name>Apple</Name>", x)
    End Sub
End Class
