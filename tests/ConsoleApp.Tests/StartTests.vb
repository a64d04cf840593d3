Imports System.Windows.Forms

''' <summary>The start of the console program: usage, default.cfg, switches and error codes, -r and -k.</summary>
Public Class StartTests
    <Fact>
    Public Sub UsagePrintsSwitchListAndExits1()
        Dim p As New Program
        For Each a In {"-?", "/?", "-help"}
            Assert.Equal(1, p.Run(a))
            Assert.Contains("-s[FileName]", p.Output)
            Assert.Contains("-k                    Show the Secure Code", p.Output)
        Next
    End Sub

    <Fact>
    Public Sub FirstRunWritesDefaultCfgAndSecondRunReadsIt()
        Dim p As New Program
        Assert.Equal(13, p.Run())
        Assert.Contains("version", p.Output)
        Dim cfg = File.ReadAllText(p.Cfg())
        Assert.Contains("NeedLogo=YES", cfg)
        Assert.Contains("WritingMethod=NS", cfg)
        File.WriteAllText(p.Cfg(), cfg.Replace("NeedLogo=YES", " NeedLogo = no"))
        Assert.Equal(13, p.Run())
        Assert.DoesNotContain("version", p.Output)
        Assert.Contains("Target file is not created", p.Output)
    End Sub

    <Fact>
    Public Sub BadSwitchMissingSourceAndMissingTargetFolderGiveTheirCodes()
        Dim p As New Program
        Dim src = Path.Combine(p.Folder, "a.csv")
        File.WriteAllText(src, "a,b" & vbLf & "1,2" & vbLf)
        Assert.Equal(1, p.Run("-x"))
        Assert.Contains("error 1: argument begins with unappropriate character: x", p.Output)
        Assert.Contains("argument begins with unappropriate character", p.ErrFile())
        Assert.Equal(1, p.Run("x"))
        Assert.Contains("Mandatory input paramter -s", p.Output)
        Assert.Equal(2, p.Run("-s/no/such.xls"))
        Assert.Contains("Source File doesnt exist", p.ErrFile())
        Assert.Equal(5, p.Run("-s" & src, "-t/no/such/dir/a.xml"))
        Assert.Contains("TargetFileName directory doesnt exist", p.ErrFile())
        Assert.Equal(1, p.Run("-s" & src, "-gpdf"))
        Assert.Contains("unappropriate Target Type Name", p.ErrFile())
    End Sub

    <Fact>
    Public Sub WarningsSwitchDisablesAndEnablesMessages()
        Dim p As New Program
        Assert.Equal(2, p.Run("-!-", "-s/no/such.xls"))
        Assert.DoesNotContain("error 2", p.Output)
        Assert.Contains("Source File doesnt exist", p.ErrFile())
        Assert.Equal(2, p.Run("-!+", "-s/no/such.xls"))
        Assert.Contains("error 2", p.Output)
    End Sub

    <Fact>
    Public Sub RegistrationFormOpensAndTakesNoKey()
        Dim f = Program.CloseForm(AddressOf ConsoleApp.Module1.ShowRegForm)
        Assert.IsType(Of XMLConverter.frmRegister)(f)
        Assert.Empty(f.Controls.Find("TextBox1", True))
        Assert.DoesNotContain(f.Controls.Cast(Of Control), Function(c) TypeOf c Is TextBox)
    End Sub

    <Fact>
    Public Sub SecureCodeFormShowsTheCodeOfThisMachine()
        Dim f = Program.CloseForm(AddressOf ConsoleApp.Module1.ShowSecureCode)
        Dim code = f.Controls.Find("TextBox1", True)(0).Text
        Assert.Equal(ConsoleApp.Module1.HelpDoc, code)
        Assert.NotEqual("Df32215552d4563EB2", code)
        Assert.Matches("^D[A-Za-z0-9]+d[A-Za-z0-9]+$", code)
    End Sub
End Class
