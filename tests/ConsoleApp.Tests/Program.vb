Imports System.Diagnostics
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>Runs the built console program as a user does, from a private copy of its folder with the test data.</summary>
Public Class Program
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cmdtest_" & Guid.NewGuid().ToString("N"))
    Public Output As String
    Public ReadOnly Env As New Collections.Generic.Dictionary(Of String, String)

    Public Sub New()
        Directory.CreateDirectory(Folder)
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Dim bin = Path.GetDirectoryName(GetType(Program).Assembly.Location)
        Dim out = Path.Combine(bin, "..", "..", "..", "..", "..", "out")
        For Each f In Directory.GetFiles(out, "*.dll").Concat(Directory.GetFiles(out, "*.exe*")).Concat(Directory.GetFiles(bin)).Concat(Directory.GetFiles(Path.Combine(bin, "data")))
            If Not File.Exists(Src(Path.GetFileName(f))) Then File.Copy(f, Src(Path.GetFileName(f)))
        Next
        File.WriteAllText(Src("book.csv"), "Name,Amount,Day" & vbLf & "Apple,3,2024-01-15" & vbLf & "Pear,5,2024-02-20" & vbLf)
        File.WriteAllText(Src("fixed.txt"), "Apple 3 2024-01-15" & vbLf & "Pear 5 2024-02-20" & vbLf)
        ' A Word 97 file as Doc2Mdb reads it: the text after the 806-byte header, up to a run of NULs.
        Dim doc(1199) As Byte
        Text.Encoding.ASCII.GetBytes("Apple 3 2024-01-15" & vbCr & "Pear 5 2024-02-20" & vbCr).CopyTo(doc, 806)
        doc(806 + 37 + 30) = 4
        File.WriteAllBytes(Src("memo.doc"), doc)
        Sql("book.mdb", "CREATE TABLE Orders (Name Text(50), Amount Double, Day Date); INSERT INTO Orders VALUES ('Apple', 3, '2024-01-15'), ('Pear', 5.5, '2024-02-20');" &
            "CREATE TABLE [My Items] (Item Text(50), Count Long, Added Date); INSERT INTO [My Items] VALUES ('Bolt', 10, '2023-12-01'), ('Nut', 20, '2023-12-02');")
    End Sub

    Public Function Src(name As String) As String
        Return Path.Combine(Folder, name)
    End Function

    ''' <summary>Runs SQL on a database file (SQLite, as the program's Jet stand-in reads it); returns the first value.</summary>
    Public Function Sql(db As String, text As String) As Object
        Using c As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Src(db))
            c.Open()
            Return New Mono.Data.Sqlite.SqliteCommand(text, c).ExecuteScalar()
        End Using
    End Function

    Public Sub WriteCfg(ParamArray lines() As String)
        File.WriteAllLines(Cfg(), lines)
    End Sub

    Public Function Run(ParamArray args() As String) As Integer
        Dim psi As New ProcessStartInfo("mono", """" & Src("XMLConverterCmd.exe") & """ " & String.Join(" ", args))
        psi.UseShellExecute = False
        psi.WorkingDirectory = Folder
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        For Each kv In Env
            psi.EnvironmentVariables(kv.Key) = kv.Value
        Next
        Using p = System.Diagnostics.Process.Start(psi)
            Output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>Runs Work as Main starts it, with the demo limits off (what the licence check holds back), in an AppDomain of its own.</summary>
    Public Function RunUnlicensed(ParamArray args() As String) As Integer
        Dim d = AppDomain.CreateDomain("run", Nothing, New AppDomainSetup With {.ApplicationBase = Folder})
        Try
            Return CType(d.CreateInstanceAndUnwrap(GetType(Unlicensed).Assembly.FullName, GetType(Unlicensed).FullName), Unlicensed).Run(args)
        Finally
            AppDomain.Unload(d)
        End Try
    End Function

    Public Function ErrFile() As String
        Return File.ReadAllText(Src("XMLConverterCMD.err"))
    End Function

    Public Function Cfg() As String
        Return Src("default.cfg")
    End Function

    ''' <summary>Calls show on a thread of its own and closes every form it opens once shown; returns the first form.</summary>
    Public Shared Function CloseForm(show As Action) As Form
        Dim seen As Form = Nothing
        Dim t As New Threading.Thread(
            Sub()
                Dim tm As New Timer With {.Interval = 500}
                AddHandler tm.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            If seen Is Nothing Then seen = f
                                            f.Close()
                                        Next
                                    End Sub
                tm.Start()
                show()
                tm.Stop()
            End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        Assert.True(t.Join(30000), "the form did not close")
        Return seen
    End Function
End Class

''' <summary>Main's steps after the licence check (config, switches, Work) with IsDemo off.</summary>
Public Class Unlicensed
    Inherits MarshalByRefObject

    Public Function Run(args() As String) As Integer
        Dim m = GetType(ConsoleApp.Module1), flags = BindingFlags.NonPublic Or BindingFlags.Static
        ConsoleApp.Module1.Parameters = ConsoleApp.Module1.Prm
        m.GetField("startTime", flags).SetValue(Nothing, DateAndTime.Timer)
        m.GetMethod("LoadOrCreateConfig", flags).Invoke(Nothing, Nothing)
        m.GetField("TagSuffix", flags).SetValue(Nothing, If(ConsoleApp.Module1.Parameters.Clear13 = "YES", "", vbCr))
        m.GetField("commandArgs", flags).SetValue(Nothing, args)
        m.GetField("useSourceTableList", flags).SetValue(Nothing, args.Any(Function(a) UCase(Mid(a, 2, 1)) = "N"))
        ConsoleApp.Module1.IsDemo = False
        ConsoleApp.Module1.Work()
        Return ConsoleApp.Module1.Returned
    End Function
End Class
