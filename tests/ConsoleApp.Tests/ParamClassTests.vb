''' <summary>The value rules of the settings (Common.ParamClass) that Work and default.cfg rest on.</summary>
Public Class ParamClassTests
    <Fact>
    Public Sub SettersFoldCaseAndRaiseErFlagOnBadValues()
        Dim p As New Common.ParamClass
        ConsoleApp.Module1.ErFlag = False
        p.TargetTypeName = "XSD"
        p.MappingMethod = "a"
        p.WritingMethod = "ws"
        p.FastXls = "yes"
        Assert.False(ConsoleApp.Module1.ErFlag)
        Assert.Equal("xsd|A|WS|YES", String.Join("|", p.TargetTypeName, p.MappingMethod, p.WritingMethod, p.FastXls))
        For Each bad As Action In {Sub() p.TargetTypeName = "pdf", Sub() p.MappingMethod = "x", Sub() p.WritingMethod = "zz",
                                   Sub() p.NeedXSLtemplate = "maybe", Sub() p.SourceFileName = "/no/such.xls", Sub() p.TargetFileName = "/no/such/dir/a.xml"}
            ConsoleApp.Module1.ErFlag = False
            bad()
            Assert.True(ConsoleApp.Module1.ErFlag)
        Next
        Assert.Equal("xsd|A|WS", String.Join("|", p.TargetTypeName, p.MappingMethod, p.WritingMethod))
    End Sub

    <Fact>
    Public Sub SourceNameGivesFileNameTypeAndEmptiness()
        Dim p As New Common.ParamClass
        Assert.True(p.IsEmpty)
        Dim f = Path.Combine(Path.GetTempPath(), "My Book." & Guid.NewGuid().ToString("N").Substring(0, 3) & ".xlsx")
        File.WriteAllText(f, "")
        p.SourceFileName = f
        Assert.Equal(Path.GetFileName(f), p.SourceFileNameTxt)
        Assert.Equal("XLSX", p.SourceTypeName)
        Assert.False(p.IsEmpty)
        File.Delete(f)
    End Sub
End Class
