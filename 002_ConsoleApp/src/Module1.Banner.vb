Partial Module Module1

    ''' <summary>Txt2Mdb's failure codes, returned as the exit code (2 as for a missing source).</summary>
    Public Enum ConvertStatus
        FileNotFound = 2
        csvToTableError = 7
    End Enum

    ''' <summary>The title and version shown before the usage text and on a run with no arguments.</summary>
    Public Sub PrintBanner()
        Console.WriteLine("")
        Console.WriteLine("XML Converter Cmd  version 3.47")
        Console.WriteLine("Converts Excel, Access, Word, text/CSV and ODBC data to XML, DTD and XSD.")
    End Sub

    ''' <summary>-r: the licence component's registration dialog.</summary>
    Public Sub ShowRegForm()
        Dim f As New XMLConverter.frmRegister
        f.curAppName = "XML Converter"
        f.frmNumber = "56509"
        f.frmHeight = 1024
        f.ShowDialog()
    End Sub

    ''' <summary>-k: the form with this machine's secure code.</summary>
    Public Sub ShowSecureCode()
        Dim f As New frmSecureCode
        f.curAppName = "XML Converter"
        f.frmNumber = "56509"
        f.ShowDialog()
    End Sub
End Module
