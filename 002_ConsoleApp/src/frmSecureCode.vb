''' <summary>
''' A form that builds a code tied to this machine and shows it with a purchase link and a mail
''' link. On load it writes an explanation into a label, then calls doHelpDoc, which fills HelpDoc
''' from the first ready fixed drive found while scanning drive letters A to Z. It then puts HelpDoc
''' in the text box and into the mail link's body. curAppName and frmNumber are read during Load, so
''' they must be set before the form is shown.
''' </summary>
Public Class frmSecureCode
    Public curAppName As String, frmNumber As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the chosen drive's letter, total size and serial number, then builds HelpDoc from
    ''' them. If no ready fixed drive exists, it shows a warning and leaves HelpDoc as it was.
    ''' </summary>
    Private Sub doHelpDoc()
        'Define Variables
        Dim DriveName As String
        Dim Temp1, Temp2 As Long
        Dim TempNum, LockNum As String
        Dim DriveFound As Boolean
        'Checking the location of hard disk drives in the system
        Dim Dr As New Scripting.FileSystemObject     'object of fileSO
        DriveFound = False
        Dr = CreateObject("Scripting.FileSystemObject")
        If Dr.Drives.Count < 1 Then
            MessageBox.Show("Your system has no any drive!", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim I As Integer
        ' 65 to 90 are the character codes for A to Z. A letter with no drive throws, and the
        ' empty Catch skips it.
        For I = 65 To 90
            Try
                DriveName = Dr.Drives(Chr(I).ToString()).DriveLetter
                If Dr.Drives(DriveName).IsReady() = True Then
                    Temp1 = Dr.Drives(DriveName).TotalSize
                    ' Math.Abs keeps a minus sign out of the digit string that is encoded later.
                    Temp2 = Math.Abs(Dr.Drives(DriveName).SerialNumber)
                    If Dr.Drives(DriveName).DriveType = Scripting.DriveTypeConst.Fixed Then
                        DriveFound = True
                        Exit For
                    End If
                End If
            Catch ex As Exception     'If an error is found. Return nothing back
            End Try
        Next
        If DriveFound = False Then
            MessageBox.Show("Your system has no any HARD drive!" & vbLf & "(or your hard drive is not ready)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        'Make the Code
        HelpDoc = Chr(Asc(DriveName) + 1)
        TempNum = Temp1
        ' (100 * Month(Now)) / Month(Now) is always 100, because the month is 1 to 12. Two digits
        ' from 65 to 90 or 97 to 99 become one character, three digits from 101 to 122 become one
        ' character, and any other digit is copied as is. For example, "1024" yields "f4".
        Do Until Len(TempNum) <= 0      'First, Encrypt TotalDiskSize
            LockNum = CInt(Mid(TempNum, 1, 2))
            If (LockNum > 64 And LockNum < 91) Or (LockNum > 96 And LockNum < (100 * Month(Now)) / Month(Now)) Then
                TempNum = Mid(TempNum, 3)
                HelpDoc = HelpDoc + Chr(LockNum)
            Else
                LockNum = CInt(Mid(TempNum, 1, 3))
                If LockNum > (100 * Month(Now)) / Month(Now) And LockNum < (123 * Month(Now)) / Month(Now) Then
                    TempNum = Mid(TempNum, 4)
                    HelpDoc = HelpDoc + Chr(LockNum)
                Else
                    HelpDoc = HelpDoc + Mid(TempNum, 1, 1)
                    TempNum = Mid(TempNum, 2)
                End If
            End If
        Loop
        ' This always appends Chr(100), which separates the size part from the serial part.
        HelpDoc = HelpDoc + Chr((100 * Month(Now)) / Month(Now))


        TempNum = ""
        ' Reverses the serial digits, so 12345 becomes "54321".
        For I = 1 To Len(CType(Temp2, String))      'Next, Encrypt Serial Number, Note: Reverse Order
            TempNum = TempNum & Mid(CType(Temp2, String), Len(CType(Temp2, String)) - I + 1, 1)
        Next
        ' Applies the same encoding rules as the size loop, since the month expressions again
        ' reduce to 91 and 123.
        Do Until Len(TempNum) <= 0
            LockNum = CInt(Mid(TempNum, 1, 2))
            If (LockNum > 64 And LockNum < (91 * Month(Now)) / Month(Now)) Or (LockNum > 96 And LockNum < 100) Then
                TempNum = Mid(TempNum, 3)
                HelpDoc = HelpDoc + Chr(LockNum)
            Else
                LockNum = CInt(Mid(TempNum, 1, 3))
                If LockNum > 100 And LockNum < (123 * Month(Now)) / Month(Now) Then
                    TempNum = Mid(TempNum, 4)
                    HelpDoc = HelpDoc + Chr(LockNum)
                Else
                    HelpDoc = HelpDoc + Mid(TempNum, 1, 1)
                    TempNum = Mid(TempNum, 2)
                End If
            End If
        Loop
        Exit Sub

    End Sub
    Private Sub frmSecureCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Label1.Text = "If you wish to legalize the " + curAppName + ", during Registration  you have to insert this Secure Code into order page. Then we shall send you registration info."
        ' doHelpDoc must run first, because the text box and the mail link both read HelpDoc.
        doHelpDoc()
        TextBox1.Text = HelpDoc
        ' The first 12 characters of the label become clickable, carrying the purchase address
        ' with frmNumber appended.
        LinkLabel1.Links.Add(0, 12, "http://www.regsoft.net/purchase.php3?productid=" + frmNumber)
        LinkLabel2.Links.Add(0, 32, "mailto:support@vendor.example?subject=My Secure Code&body=My Secure Code for " + curAppName + " registration is " + HelpDoc)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Marks the link as visited, then opens its data with the system's default handler. Any
        ' failure is reported as a connection problem.
        LinkLabel1.Links(LinkLabel1.Links.IndexOf(e.Link)).Visited = True
        Try
            System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
        Catch ex As Exception
            MessageBox.Show("Internet connection problem!", curAppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' Does the same as LinkLabel1, but for the mail link that carries the code.
        LinkLabel2.Links(LinkLabel2.Links.IndexOf(e.Link)).Visited = True
        Try
            System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
        Catch ex As Exception
            MessageBox.Show("Internet connection problem!", curAppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Class
