' Loads the converter's settings from a default.cfg file in the application folder into the shared
' Parameters object. On first run, when that file is missing, it instead writes the file out from
' whatever values Parameters currently holds. The file is line-based key=value text with ' and ;
' comment lines, so a generated file can be edited by hand and read back by the same routine.
' Reading only overwrites keys that appear with a usable value, so whatever Parameters held before
' the call survives for every key the file omits or leaves blank. Errors while creating the file
' are reported through the console, ErrStr and Returned, while an existing file that cannot be
' opened is passed over silently.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data.Odbc
Imports System.Xml
Imports System.IO
Partial Module Module1
    Private Sub LoadOrCreateConfig()

        ' Open default.cfg file and read parameters values, or create it with the current values if it is missing
        ' If Parameter's value is not presents in command string - read value from default.cfg file
        Dim fi As New FileInfo(AppPath + "default.cfg")
        ' Holds the table value read from the file apart from Parameters. It is copied over only
        ' at the end and only when non-empty, so the creation branch, which never sets it, leaves
        ' Parameters.SourceTblName_Num as it was.
        Dim SourceTblName_Num As String = ""   ' Name of table/spreadsheet or number of spreadsheet/table
        Dim UnitFile As Integer
        Dim line As String, Posn As Integer, SetCom As String, SetVal As String
        ' Creation branch: the file is written from the current Parameters values, so the first
        ' run saves the in-memory settings as the defaults for later runs. Nothing is read back in
        ' this branch.
        If Not fi.Exists() Then
            Try
                ' FreeFile returns an unused VB file number, and opening in Append mode creates
                ' the file because it does not exist yet.
                UnitFile = FreeFile()
                FileOpen(UnitFile, AppPath + "default.cfg", OpenMode.Append)
                PrintLine(UnitFile, "' SourceFileName. A Name of Data Source file with full path like:")
                PrintLine(UnitFile, "' C:/MyDirectory/MyBook.xls")
                PrintLine(UnitFile, "SourceFileName=" + Parameters.SourceFileName)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' SourceTblName_Num. Name or a number of spreadsheet or table, which belongs to your Data Source file")
                PrintLine(UnitFile, "' If [SourceTableName/or Number] argument is name of table/spreadsheet and contents begining or ending ")
                PrintLine(UnitFile, "' spaces you must enclose it in '[ ]' brackets")
                ' When the table value equals that particular marker string, an empty value is
                ' written instead. On reading, an empty value for this key is skipped, so the
                ' marker never comes back from the file and Parameters keeps whatever it held.
                PrintLine(UnitFile, "SourceTblName_Num=" + IIf(Parameters.SourceTblName_Num = "¤¤¤¤¤", "", Parameters.SourceTblName_Num))
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' TargetTypeName. A Name of Data Target Type.  Values: dtd, xsd, Xml")
                PrintLine(UnitFile, "TargetTypeName=" + Parameters.TargetTypeName)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' TargetFileName. A Name of Data Target file with full path like:  C:/MyDirectory/MyBook.xml")
                ' TargetFileName is always written blank. Blank values are ignored on reading, so
                ' this line has no effect until someone fills it in.
                PrintLine(UnitFile, "TargetFileName=")
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' MappingMethod. Values: e - Map out as Element,  a - Map out as Attribute, r - Map out as Row Content")
                PrintLine(UnitFile, "MappingMethod=" + Parameters.MappingMethod)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' WritingMethod. Values:  ns - XML without Schema, ws - XML with Schema, dg - XML in DiffGram format")
                PrintLine(UnitFile, "WritingMethod=" + Parameters.WritingMethod)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' NeedXSLtemplate.   Values:  yes, no")
                PrintLine(UnitFile, "NeedXSLtemplate=" + Parameters.NeedXSLtemplate)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' Scenario.   Values:  yes, no. Use predefined XML transformation scenario")
                PrintLine(UnitFile, "Scenario=" + Parameters.Scenario)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' NeedXLSheader.   Values:  yes, no")
                PrintLine(UnitFile, "NeedXLSheader=" + Parameters.NeedXLSheader)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' FastXls. Fast converting mode for Excel workbooks.  Values:  yes, no")
                PrintLine(UnitFile, "FastXls=" + Parameters.FastXls)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "'WordWdth.   Width  of  Word  document  or  text  file  in  characters")
                PrintLine(UnitFile, "WordWdth=" + CStr(Parameters.WordWdth))
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "'Delimited source (txt,csv etc.)")
                PrintLine(UnitFile, "Delimited=" + Parameters.Delimited)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "'DelimitedChr. Symbol(s)-delimiter ")
                PrintLine(UnitFile, "DelimitedChr=" + CStr(Parameters.DelimitedChr))
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "'Clear13. Clear 13-th ending symbol from xml lines")
                PrintLine(UnitFile, "Clear13=" + Parameters.Clear13)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' NeedLogo.   Values:  yes, no")
                PrintLine(UnitFile, "' If you run XML Converter with empty command string and NeedLogo=YES you will see short information about this program.")
                PrintLine(UnitFile, "NeedLogo=" + Parameters.NeedLogo)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "' NeedProgresBar.   Values:  yes, no")
                PrintLine(UnitFile, "' If you do not want to see a progres sbar, which shows the proportion of the work done you may give the parameter value 'no'. Default is yes.")
                PrintLine(UnitFile, "NeedProgresBar=" + Parameters.NeedProgresBar)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "EncodeLow=" + Parameters.EncodeLow)
                PrintLine(UnitFile, "UTF8=" + Parameters.UTF8)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "'EmptyTags, yes - include tags with empty values")
                PrintLine(UnitFile, "EmptyTags=" + Parameters.EmptyTags)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "'-------------------------------------------------------------")
                PrintLine(UnitFile, "'                XML tags setting variables")
                PrintLine(UnitFile, "'-------------------------------------------------------------")
                ' The tag keys below, and RidDBtags, all contain the lowercase text "tag". The
                ' reader lets such keys through even when their value is blank, so a tag can be
                ' deliberately emptied by editing this file. SetTransX does not contain it, so a
                ' blank SetTransX is ignored.
                PrintLine(UnitFile, "SetTransX=" + Parameters.SetTransX)
                PrintLine(UnitFile, "tag1Database=" + Parameters.tag1Database)
                PrintLine(UnitFile, "tag2Database=" + Parameters.tag2Database)
                PrintLine(UnitFile, "tagEndDatabase=" + Parameters.tagEndDatabase)
                PrintLine(UnitFile, "tag1Table=" + Parameters.tag1Table)
                PrintLine(UnitFile, "tag2Table=" + Parameters.tag2Table)
                PrintLine(UnitFile, "tagEndTable=" + Parameters.tagEndTable)
                PrintLine(UnitFile, "tag1Record=" + Parameters.tag1Record)
                PrintLine(UnitFile, "tag2Record=" + Parameters.tag2Record)
                PrintLine(UnitFile, "tagEndRecord=" + Parameters.tagEndRecord)
                PrintLine(UnitFile, "tag1Field=" + Parameters.tag1Field)
                PrintLine(UnitFile, "tag2Field=" + Parameters.tag2Field)
                PrintLine(UnitFile, "tag3Field=" + Parameters.tag3Field)
                PrintLine(UnitFile, "tag4Field=" + Parameters.tag4Field)
                PrintLine(UnitFile, "tagEndField=" + Parameters.tagEndField)
                PrintLine(UnitFile, "RidDBtags=" + Parameters.RidDBtags)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "'-------------------------------------------------------------")
                PrintLine(UnitFile, "'                XSL style-sheet variables")
                PrintLine(UnitFile, "'-------------------------------------------------------------")
                PrintLine(UnitFile, "TitleFont=" + Parameters.TitleFont)
                PrintLine(UnitFile, "TitleFClr=" + Parameters.TitleFClr)
                PrintLine(UnitFile, "TitleBClr=" + Parameters.TitleBClr)
                PrintLine(UnitFile, "TitleStyle=" + Parameters.TitleStyle)
                PrintLine(UnitFile, "TitleSize=" + Parameters.TitleSize)
                PrintLine(UnitFile, "OddFont=" + Parameters.OddFont)
                PrintLine(UnitFile, "OddFClr=" + Parameters.OddFClr)
                PrintLine(UnitFile, "OddBClr=" + Parameters.OddBClr)
                PrintLine(UnitFile, "OddStyle=" + Parameters.OddStyle)
                PrintLine(UnitFile, "OddSize=" + Parameters.OddSize)
                PrintLine(UnitFile, "EvenFont=" + Parameters.EvenFont)
                PrintLine(UnitFile, "EvenFClr=" + Parameters.EvenFClr)
                PrintLine(UnitFile, "EvenBClr=" + Parameters.EvenBClr)
                PrintLine(UnitFile, "EvenStyle=" + Parameters.EvenStyle)
                PrintLine(UnitFile, "EvenSize=" + Parameters.EvenSize)
                PrintLine(UnitFile, "BgClr=" + Parameters.BgClr)
                PrintLine(UnitFile, "BorderClr=" + Parameters.BorderClr)
                PrintLine(UnitFile, "BorderClrLgt=" + Parameters.BorderClrLgt)
                PrintLine(UnitFile, "BorderClrDrk=" + Parameters.BorderClrDrk)
                PrintLine(UnitFile, "BorderW=" + Parameters.BorderW)
                PrintLine(UnitFile, "CellP=" + Parameters.CellP)
                PrintLine(UnitFile, "CellS=" + Parameters.CellS)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "ReplaceChrMnemCode=" + Parameters.ReplaceChrMnemCode)
                PrintLine(UnitFile, "'")
                PrintLine(UnitFile, "'-------------------------------------------------------------")
                PrintLine(UnitFile, "'                DB Connection variables")
                PrintLine(UnitFile, "'-------------------------------------------------------------")
                PrintLine(UnitFile, "UseDbConnection=" + Parameters.UseDbConnection)
                ' Numeric settings go through CStr here, and on reading they are parsed back only
                ' when IsNumeric accepts the text.
                PrintLine(UnitFile, "'DatabaseType, 0 - use Oracle database, 1 - MS SQL Server, 2 - MySQL, 3 - ODBC Connection")
                PrintLine(UnitFile, "DatabaseType=" + CStr(Parameters.DatabaseType))
                PrintLine(UnitFile, "db_UserName=" + Parameters.db_UserName)
                PrintLine(UnitFile, "db_Password=" + Parameters.db_Password)
                PrintLine(UnitFile, "db_Name=" + Parameters.db_Name)
                PrintLine(UnitFile, "db_InitCtlg=" + Parameters.db_InitCtlg)
                PrintLine(UnitFile, "db_SQLstr=" + Parameters.db_SQLstr)
                PrintLine(UnitFile, "db_ODBCidx=" + CStr(Parameters.db_ODBCidx))

                ' The file is closed before leaving the Try block so the VB file number is
                ' released on success.
                FileClose(UnitFile)
            Catch ex As Exception
                ' On any write error the file number is closed, the message is printed and
                ' appended to ErrStr after a line feed, Returned is set to 4, and the routine
                ' leaves without reading. A file that Append already created stays on disk,
                ' possibly partial, and the next run will read it as the existing file.
                FileClose(UnitFile)
                Console.WriteLine(ex.Message)
                ErrStr &= vbLf & ex.Message
                Returned = 4
                Exit Sub
            End Try
        Else
            ' Read branch: every recognised key found in the file overwrites the matching
            ' Parameters member, in file order.
            UnitFile = FreeFile()
            Try
                FileOpen(UnitFile, AppPath + "default.cfg", OpenMode.Input)
            Catch ex As Exception
                ' An open failure leaves quietly: no console message, nothing added to ErrStr,
                ' Returned unchanged, and Parameters keeps its prior values.
                Exit Sub
            End Try
            While (Not EOF(UnitFile))   ' Read lines from file default.cfg
                line = LineInput(UnitFile)
                ' Leading spaces are trimmed first, so an indented ' or ; line is still treated as
                ' a comment and a line of only spaces becomes empty and is skipped.
                line = VB.LTrim(line)
                If (line.Length <= 0 OrElse line.Chars(0) = "'" OrElse line.Chars(0) = ";") Then Continue While
                ' Only the first "=" splits the line, so a value may itself contain "=". For
                ' example, "db_SQLstr = select * from t where a=1" has Posn 11, giving the key
                ' "db_SQLstr" and the value "select * from t where a=1".
                Posn = InStr(line, "=")
                ' Lines with no "=" are ignored. A line that starts with "=" yields an empty key,
                ' which matches no Case below and is likewise ignored.
                If Posn <= 0 Then Continue While
                SetCom = VB.Trim(Mid(line, 1, Posn - 1))
                SetVal = VB.Trim(Mid(line, Posn + 1))
                ' A blank value is skipped unless the key contains "tag", so most settings cannot
                ' be cleared from the file and keep their previous value. Tag keys such as
                ' tag2Field or tagEndTable are still assigned the empty string.
                If (SetVal.Length <= 0) And InStr(SetCom, "tag") = 0 Then Continue While
                ' There is no Case Else, so unknown or misspelt keys are dropped without notice.
                ' When a key appears more than once, the last occurrence wins because each match
                ' simply overwrites the member.
                Select Case SetCom
                    Case "SourceFileName"
                        Parameters.SourceFileName = SetVal
                    Case "SourceTblName_Num"
                        SourceTblName_Num = SetVal
                    Case "TargetTypeName"
                        Parameters.TargetTypeName = SetVal
                    Case "TargetFileName"
                        Parameters.TargetFileName = SetVal
                    ' TableSettings is read here although the generated file never writes it. It
                    ' only takes effect when someone adds the line by hand.
                    Case "TableSettings"
                        Parameters.TableSettings = SetVal
                    Case "MappingMethod"
                        Parameters.MappingMethod = SetVal
                    Case "WritingMethod"
                        Parameters.WritingMethod = SetVal
                    Case "NeedXSLtemplate"
                        Parameters.NeedXSLtemplate = SetVal
                    Case "Scenario"
                        Parameters.Scenario = SetVal
                    Case "NeedXLSheader"
                        Parameters.NeedXLSheader = SetVal
                    Case "NeedLogo"
                        Parameters.NeedLogo = SetVal
                    Case "NeedProgresBar"
                        Parameters.NeedProgresBar = SetVal
                    Case "FastXls"
                        Parameters.FastXls = SetVal
                    Case "WordWdth"
                        ' A value that is not a number is skipped, as a malformed line is.
                        If IsNumeric(SetVal) Then Parameters.WordWdth = CInt(SetVal)
                    Case "Delimited"
                        Parameters.Delimited = SetVal
                    Case "DelimitedChr"
                        ' Only the first character of the value is kept, so "DelimitedChr=;," sets
                        ' ';'. The value cannot be empty at this point because of the blank-value
                        ' filter above. Because the value is trimmed, a delimiter given as a space
                        ' trims to empty and is skipped.
                        Parameters.DelimitedChr = SetVal.Chars(0)
                    Case "Clear13"
                        Parameters.Clear13 = SetVal
                    Case "EncodeLow"
                        Parameters.EncodeLow = SetVal
                    Case "EmptyTags"
                        Parameters.EmptyTags = SetVal
                    Case "UTF8"
                        Parameters.UTF8 = SetVal
                    Case "SetTransX"
                        Parameters.SetTransX = SetVal
                    Case "tag1Database"
                        Parameters.tag1Database = SetVal
                    Case "tag2Database"
                        Parameters.tag2Database = SetVal
                    Case "tagEndDatabase"
                        Parameters.tagEndDatabase = SetVal
                    Case "tag1Table"
                        Parameters.tag1Table = SetVal
                    Case "tag2Table"
                        Parameters.tag2Table = SetVal
                    Case "tagEndTable"
                        Parameters.tagEndTable = SetVal
                    Case "tag1Record"
                        Parameters.tag1Record = SetVal
                    Case "tag2Record"
                        Parameters.tag2Record = SetVal
                    Case "tagEndRecord"
                        Parameters.tagEndRecord = SetVal
                    Case "tag1Field"
                        Parameters.tag1Field = SetVal
                    Case "tag2Field"
                        Parameters.tag2Field = SetVal
                    Case "tag3Field"
                        Parameters.tag3Field = SetVal
                    Case "tag4Field"
                        Parameters.tag4Field = SetVal
                    Case "tagEndField"
                        Parameters.tagEndField = SetVal
                    Case "RidDBtags"
                        Parameters.RidDBtags = SetVal
                    Case "TitleFont"
                        Parameters.TitleFont = SetVal
                    Case "TitleFClr"
                        Parameters.TitleFClr = SetVal
                    Case "TitleBClr"
                        Parameters.TitleBClr = SetVal
                    Case "TitleStyle"
                        Parameters.TitleStyle = SetVal
                    Case "TitleSize"
                        Parameters.TitleSize = SetVal
                    Case "OddFont"
                        Parameters.OddFont = SetVal
                    Case "OddFClr"
                        Parameters.OddFClr = SetVal
                    Case "OddBClr"
                        Parameters.OddBClr = SetVal
                    Case "OddStyle"
                        Parameters.OddStyle = SetVal
                    Case "OddSize"
                        Parameters.OddSize = SetVal
                    Case "EvenFont"
                        Parameters.EvenFont = SetVal
                    Case "EvenFClr"
                        Parameters.EvenFClr = SetVal
                    Case "EvenBClr"
                        Parameters.EvenBClr = SetVal
                    Case "EvenStyle"
                        Parameters.EvenStyle = SetVal
                    Case "EvenSize"
                        Parameters.EvenSize = SetVal
                    Case "BgClr"
                        Parameters.BgClr = SetVal
                    Case "BorderClr"
                        Parameters.BorderClr = SetVal
                    Case "BorderClrLgt"
                        Parameters.BorderClrLgt = SetVal
                    Case "BorderClrDrk"
                        Parameters.BorderClrDrk = SetVal
                    Case "BorderW"
                        Parameters.BorderW = SetVal
                    Case "CellP"
                        Parameters.CellP = SetVal
                    Case "CellS"
                        Parameters.CellS = SetVal
                    Case "ReplaceChrMnemCode"
                        Parameters.ReplaceChrMnemCode = SetVal

                    Case "UseDbConnection"
                        Parameters.UseDbConnection = SetVal
                    Case "DatabaseType"
                        ' A value that is not a number is skipped. The generated file lists 0 to
                        ' 3 as the meaningful values.
                        If IsNumeric(SetVal) Then Parameters.DatabaseType = CInt(SetVal)
                    Case "db_UserName"
                        Parameters.db_UserName = SetVal
                    Case "db_Password"
                        Parameters.db_Password = SetVal
                    Case "db_Name"
                        Parameters.db_Name = SetVal
                    Case "db_InitCtlg"
                        Parameters.db_InitCtlg = SetVal
                    Case "db_SQLstr"
                        Parameters.db_SQLstr = SetVal
                    Case "db_ODBCidx"
                        ' A value that is not a number is skipped; one outside the Short range
                        ' makes CShort raise an exception.
                        If IsNumeric(SetVal) Then Parameters.db_ODBCidx = CShort(SetVal)
                End Select
            End While
            ' The file number is released once the loop reaches end of file.
            FileClose(UnitFile)
        End If
        ' Applied after the whole file has been processed and outside both branches. A non-empty
        ' table value from the file therefore replaces the current one, while a missing or blank
        ' entry, or the creation branch, leaves it unchanged.
        If SourceTblName_Num.Length > 0 Then Parameters.SourceTblName_Num = SourceTblName_Num
    End Sub

End Module
