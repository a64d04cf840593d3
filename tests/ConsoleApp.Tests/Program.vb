Imports System.Diagnostics
Imports System.Windows.Forms

''' <summary>Runs the built console program as a user does, from a private copy of its folder.</summary>
Public Class Program
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cmdtest_" & Guid.NewGuid().ToString("N"))
    Public Output As String

    Public Sub New()
        Directory.CreateDirectory(Folder)
        For Each f In Directory.GetFiles(Path.GetDirectoryName(GetType(ConsoleApp.Module1).Assembly.Location))
            File.Copy(f, Path.Combine(Folder, Path.GetFileName(f)))
        Next
    End Sub

    Public Function Run(ParamArray args() As String) As Integer
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Folder, "XMLConverterCmd.exe") & """ " & String.Join(" ", args))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = System.Diagnostics.Process.Start(psi)
            Output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    Public Function ErrFile() As String
        Return File.ReadAllText(Path.Combine(Folder, "XMLConverterCMD.err"))
    End Function

    Public Function Cfg() As String
        Return Path.Combine(Folder, "default.cfg")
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
