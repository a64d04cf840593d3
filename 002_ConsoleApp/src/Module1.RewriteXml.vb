' Rewrites XML files already on disk: each file is read whole into a string, deleted, and written
' back to the same path with changes. WrapWorksheetXml swaps the file's first line for a
' declaration and a stylesheet instruction. In combined mode it also renames the root to a
' worksheet element, inside a workbook element that the first sheet opens and the last closes. It
' then hands the file to PatchSheetReference, which may append a notice and strip "$" and quotes
' from the sheet name. EmbedDtdSchema inlines a sibling DTD as an internal DOCTYPE subset. All
' three share the module's fileNumber and report failures through ErrStr and Returned.
Imports System.Reflection
Imports System.IO
Imports System.Data.SqlClient
Imports System.Xml

Partial Module Module1
    ''' <summary>
    ''' When True, WrapWorksheetXml skips the worksheet/workbook wrapping even in combined mode and
    ''' gives the file its own declaration and stylesheet link.
    ''' </summary>
    Public SkipSheetSplit As Boolean


    Private Sub WrapWorksheetXml(ByVal FullFileName As String)
        Dim s As String
        Dim s2 As String
        Dim i1 As Integer
        Dim i2 As Integer
        ' In Binary mode FileGet reads as many characters as the string already holds, so sizing
        ' it to FileLen pulls in the whole file.
        s = New String(" "c, FileLen(FullFileName))
        Try
            fileNumber = FreeFile()
            FileOpen(fileNumber, FullFileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FileGet(fileNumber, s)
            FileClose(fileNumber)
            Try
                ' The file is deleted before it is reopened because Binary mode does not truncate,
                ' and shorter output would otherwise leave old bytes at the end.
                Kill(FullFileName)
            Catch ex As Exception
            End Try
            fileNumber = FreeFile()
            FileOpen(fileNumber, FullFileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            ' Everything up to and including the first line feed is dropped. If the text has no
            ' line feed, nothing is written and the recreated file stays empty.
            i1 = InStr(s, vbLf)
            If i1 > 0 Then
                ' Bare stylesheet name: ".xml" becomes ".xsl", and the name is cut after the last
                ' backslash, or after the last slash if there is none.
                s2 = Replace(FullFileName, ".xml", ".xsl")
                i2 = InStrRev(s2, "\")
                If i2 <= 0 Then
                    i2 = InStrRev(s2, "/")
                End If
                If i2 > 0 Then
                    s2 = Mid(s2, i2 + 1)
                End If
                s = Mid(s, i1 + 1)

                ' Combined mode needs bAll, SkipSheetSplit off and iAllLast of at least 1. The
                ' stylesheet name then comes from TargetFileName_ with its last three characters
                ' replaced by "xsl".
                If bAll And SkipSheetSplit = False And iAllLast - 1 >= 0 Then
                    s2 = Mid(TargetFileName_, 1, Len(TargetFileName_) - 3) & "xsl"
                    i2 = InStrRev(s2, "\")
                    If i2 <= 0 Then
                        i2 = InStrRev(s2, "/")
                    End If
                    If i2 > 0 Then
                        s2 = Mid(s2, i2 + 1)
                    End If

                    i2 = InStr(s, ">")
                    If i2 > 0 Then
                        ' For "<Sheet1 />" the ">" is at 10 and " /" precedes it, so Mid(s, 2, 6)
                        ' gives "Sheet1" and the result is <worksheet name="Sheet1" />. For
                        ' "<Sheet1>" the ">" is at 8 and Mid(s, 2, 6) again takes the name.
                        ' DecodeName turns escapes such as _x0020_ back into characters.
                        If Mid(s, i2 - 2, 2) = " /" Then
                            s = "<worksheet name=""" & XmlConvert.DecodeName(Mid(s, 2, i2 - 4)) & """ /" & Mid(s, i2)
                        Else
                            i2 = InStr(s, ">")
                            If i2 > 0 Then
                                s = "<worksheet name=""" & XmlConvert.DecodeName(Mid(s, 2, i2 - 2)) & """" & Mid(s, i2)
                            End If
                        End If
                    End If
                    ' Everything from the last "</" on, which is the old closing tag, becomes
                    ' </worksheet>.
                    i2 = InStrRev(s, "</")
                    If i2 > 0 Then
                        s = Mid(s, 1, i2 - 1) & "</worksheet>"
                    End If
                    ' Only iAll = 0 opens the workbook and only iAll = iAllLast - 1 closes it, so
                    ' with iAllLast = 1 one file gets both. The workbook name is the stylesheet
                    ' name minus ".xsl", decoded, followed by Parameters.SourceFileNameTxt.
                    If iAll = 0 Then
                        s = "<?xml version=""1.0"" standalone=""yes""?>" & vbLf & _
                            "<?xml-stylesheet type=""text/xsl"" href=""" & s2 & """?>" & vbLf & _
                            "<workbook name=""" & XmlConvert.DecodeName(Mid(s2, 1, Len(s2) - 4)) & Parameters.SourceFileNameTxt & """>" & vbLf & _
                            s & vbLf
                    End If
                    If iAll = iAllLast - 1 Then
                        s = s & "</workbook>"
                    End If
                Else
                    s = "<?xml version=""1.0"" standalone=""yes""?>" & vbLf & _
                        "<?xml-stylesheet type=""text/xsl"" href=""" & s2 & """?>" & vbLf & _
                        s
                End If
                FilePut(fileNumber, s)
            End If
            FileClose(fileNumber)

            ' This is called after FileClose because PatchSheetReference reuses fileNumber and
            ' reopens the same path.
            PatchSheetReference(FullFileName)
        Catch ex As Exception
            ' Errors are not rethrown: the message is printed when bWarnings is set, appended to
            ' ErrStr, and Returned is set to 13.
            If bWarnings = True Then Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & ex.Message
            Returned = 13
        End Try
    End Sub

    Private Sub PatchSheetReference(ByVal FullFileName As String)
        Dim s As String
        Try
            ' The notice is appended to Parameters.TargetFileName, not FullFileName, before any of
            ' the early returns below.
            If IsDemo Then
                fileNumber = FreeFile()
                FileOpen(fileNumber, Parameters.TargetFileName, OpenMode.Append)
                PrintLine(fileNumber, "")
                PrintLine(fileNumber, "<!-- This XML file is created by Drareren XML Converter Professional Edition.")
                PrintLine(fileNumber, "Please send any comments to support@xmlconverter.example -->")
                FileClose(fileNumber)

            End If
            ' The rename runs only without a database connection, for a source name ending in
            ' "xls" in any letter case, and when SheetName contains "$".
            If Parameters.UseDbConnection = "YES" Then Return
            If UCase(Mid(Parameters.SourceFileName, Len(Parameters.SourceFileName) - 2)) <> "XLS" Then Return
            If InStr(SheetName, "$") = 0 Then Return


            s = New String(" "c, FileLen(FullFileName))

            fileNumber = FreeFile()
            FileOpen(fileNumber, FullFileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

            FileGet(fileNumber, s)
            FileClose(fileNumber)

            Try
                Kill(FullFileName)
            Catch ex As Exception
            End Try

            ' Both names are encoded as element names appear in the XML, and every occurrence is
            ' replaced. For example, "Sheet1$" becomes "Sheet1" and "'My Sheet$'" becomes "My
            ' Sheet", written as My_x0020_Sheet.
            s = Replace(s, XmlConvert.EncodeName(SheetName), XmlConvert.EncodeName(Replace(Replace(SheetName, "$", ""), "'", "")))
            fileNumber = FreeFile()

            FileOpen(fileNumber, FullFileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

            FilePut(fileNumber, s)
            FileClose(fileNumber)
        Catch ex As Exception
            If bWarnings = True Then Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & ex.Message
            Returned = 13
        End Try
    End Sub

    Private Sub EmbedDtdSchema(ByVal FullFileName As String)
        Dim totalInfo As String
        Dim s As String
        Dim DTDFile As String
        Dim i As Integer
        Dim DtdInfo As String
        totalInfo = New String(" "c, FileLen(FullFileName))
        Try
            fileNumber = FreeFile()
            FileOpen(fileNumber, FullFileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FileGet(fileNumber, totalInfo)
            FileClose(fileNumber)
            ' The XML file is deleted only once the DTD is read, so a missing DTD leaves it as it was.
            DTDFile = Replace(FullFileName, ".xml", ".dtd")
            DtdInfo = New String(" "c, FileLen(DTDFile))
            fileNumber = FreeFile()
            FileOpen(fileNumber, DTDFile, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FileGet(fileNumber, DtdInfo)
            FileClose(fileNumber)
            Try
                Kill(DTDFile)
            Catch ex As Exception
            End Try
            Try
                Kill(FullFileName)
            Catch ex As Exception
            End Try
            fileNumber = FreeFile()
            FileOpen(fileNumber, FullFileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            ' The first line, with its line feed, stays on top, and the DOCTYPE block follows
            ' after a blank line. Text without a line feed leaves the recreated file empty.
            i = InStr(totalInfo, vbLf)
            If i > 0 Then
                s = Mid(totalInfo, 1, i) & vbLf & "<!DOCTYPE DTDSchema [" & vbLf & _
                    DtdInfo & vbLf & _
                    "]>" & vbLf & Mid(totalInfo, i + 1)
                FilePut(fileNumber, s)
            End If
            FileClose(fileNumber)
        Catch ex As Exception
            If bWarnings = True Then Console.WriteLine(ex.Message)
            ErrStr = ErrStr & vbLf & ex.Message
            Returned = 13
        End Try


    End Sub
End Module
