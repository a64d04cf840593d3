/*
 * Two startup checks that can end the process. CheckExpiry compares today's date to a fixed
 * cut-off. Once the cut-off is reached it requires a marker file in the Windows system directory,
 * and if the file is absent it shows a notice, tries to launch ModMain.PubValue and exits.
 * CheckAccessEngine, called from _Startup after the start form returns without closing, extracts a
 * database image from a library in the application folder and writes it to the temp folder. It
 * then opens the image through the ACE OLE DB provider to confirm that engine is installed. Both
 * discard any exception that escapes their steps.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
namespace XMLConverter.My {
    partial class MyApplication {
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void CheckExpiry()
        {
            string caption, systemDir, checkFile;
            Exception startError, checkError;
            try {
                var year = DateAndTime.Year(DateAndTime.Now);
                var month = DateAndTime.Month(DateAndTime.Now).ToString().PadLeft(2, '0');
                var day = DateAndTime.Day(DateAndTime.Now);
                // Month and day are zero-padded to two digits, so year + month + day forms an
                // eight-digit yyyyMMdd number that compares in date order; without the padding a
                // single-digit month or day would shorten the number and break the comparison.
                if (Conversions.ToLong(year + month + day.ToString().PadLeft(2, '0')) >= 20070531L)
                {
                    caption = ModuleAndClass.ModMain.PubLabel;
                    systemDir = System.Environment.SystemDirectory + @"\";
                    // Each character is Chr(Round(n * year / year)), which is just Chr(n), so the
                    // path is the system directory plus a fixed file name spelled out by character
                    // codes; the year terms do not change the result.
                    checkFile = systemDir + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(102 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(111 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(110 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(116 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(116 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(101 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(120 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(116 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(46 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(111 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(99 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now))))) + Conversions.ToString(Strings.Chr(Convert.ToInt32(Math.Round(120 * DateAndTime.Year(DateAndTime.Now) / (double)DateAndTime.Year(DateAndTime.Now)))));
                    // FileSystem.Dir returns an empty string when no normal file matches, so the
                    // block below runs only when the marker file is absent.
                    if (Operators.CompareString(FileSystem.Dir(checkFile, FileAttribute.Normal), "", false) == 0)
                    {
                        MessageBox.Show(ModuleAndClass.ModMain.ProdGroup + caption + ModuleAndClass.ModMain.ProdInfo + caption + ModuleAndClass.ModMain.ProdCopy, caption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        try {
                            // Starting PubValue through the shell may fail; that failure is
                            // reported with PubIcon but does not prevent the shutdown that
                            // follows.
                            System.Diagnostics.Process.Start(ModuleAndClass.ModMain.PubValue);
                        } catch (Exception ex) { ProjectData.SetProjectError(ex);
                            startError = ex;
                            MessageBox.Show(ModuleAndClass.ModMain.PubIcon, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            ProjectData.ClearProjectError();
                        }
                        // EndApp ends the process here, so nothing after CheckExpiry runs once the
                        // marker file is missing.
                        ProjectData.EndApp();
                    }
                }
            } catch (Exception ex) { ProjectData.SetProjectError(ex);
                // Any error in the date or file checks is discarded, and the application keeps
                // running.
                checkError = ex;
                ProjectData.ClearProjectError();
            }
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void CheckAccessEngine()
        {
            System.Data.OleDb.OleDbConnection connection = null;
            System.IO.FileInfo tempFile;
            int fileNumber;
            System.IO.FileInfo libraryFile;
            int startPos;
            string libraryData;
            string databaseData;
            Exception deleteError;
            string connectionString;
            Exception openError, browserError, checkError;
            try {
                // A copy left from an earlier run is deleted first; if the delete fails, the error
                // is ignored and the steps below still run.
                tempFile = new System.IO.FileInfo(GlobModl.TempDir + "TEMP_XLS.accdb");
                if (tempFile.Exists)
                {
                    try {
                        FileSystem.Kill(GlobModl.TempDir + "TEMP_XLS.accdb");
                    } catch (Exception ex) { ProjectData.SetProjectError(ex);
                        deleteError = ex;
                        ProjectData.ClearProjectError();
                    }
                }
                libraryFile = new System.IO.FileInfo(GlobModl.AppPath + "MSOfficeXML.dll");
                // Without the library there is nothing to extract, so the user is told and the
                // process ends.
                if (!libraryFile.Exists)
                {
                    MessageBox.Show("The 'AccessXML.dll' library does not exist!", "XML Converter", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    ProjectData.EndApp();
                }
                fileNumber = FileSystem.FreeFile();
                FileSystem.FileOpen(fileNumber, GlobModl.AppPath + "MSOfficeXML.dll", OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
                // The buffer is sized to the file length because binary FileGet into a string
                // reads as many characters as the string already holds, so the whole file is read
                // in one call.
                libraryData = new string(' ', Convert.ToInt32(FileSystem.FileLen(GlobModl.AppPath + "MSOfficeXML.dll")));
                FileSystem.FileGet(fileNumber, ref libraryData, -1L, false);
                FileSystem.FileClose(fileNumber);
                // The start marker is ten characters long, so the embedded data begins at startPos
                // + 10 and runs up to the character before the end marker. For example, a start
                // marker at 5 and an end marker at 40 give Mid(libraryData, 15, 25), which is
                // characters 15 to 39.
                startPos = Strings.InStr(libraryData, "^0^\0\u0002^7^\0\u0003", CompareMethod.Binary);
                databaseData = Strings.Mid(libraryData, startPos + 10, Strings.InStr(libraryData, "^DOCX^\0\u0002\0\u0003", CompareMethod.Binary) - startPos - 10);
                // The file number from FreeFile is reused, which works only because the library
                // file was closed just before.
                FileSystem.FileOpen(fileNumber, GlobModl.TempDir + "TEMP_XLS.accdb", OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
                FileSystem.FilePut(fileNumber, databaseData, -1L, false);
                FileSystem.FileClose(fileNumber);
                try {
                    // Opening and closing the connection is only a probe: success means the ACE
                    // OLE DB 12.0 provider can read the extracted database.
                    connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + GlobModl.TempDir + "TEMP_XLS.accdb";
                    connection = new System.Data.OleDb.OleDbConnection(connectionString);
                    connection.Open();
                    connection.Close();
                } catch (Exception ex) { ProjectData.SetProjectError(ex);
                    openError = ex;
                    connection.Close();
                    // If the open fails, the user sees the error text and a download page is
                    // launched; startup then continues instead of ending.
                    MessageBox.Show(openError.Message + "\n\nDownload patch from MICROSOFT DOWNLOAD WEBSITE!", "Error");
                    try {
                        System.Diagnostics.Process.Start("http://www.microsoft.com/en-us/download/details.aspx?id=13255");
                    } catch (Exception browserEx) { ProjectData.SetProjectError(browserEx);
                        browserError = browserEx;
                        MessageBox.Show("Internet connection problem!", "XML Converter", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                        ProjectData.ClearProjectError();
                    }
                    ProjectData.ClearProjectError();
                }
            } catch (Exception ex) { ProjectData.SetProjectError(ex);
                // Errors from reading, extracting or writing the files are discarded, so startup
                // continues as if the check had passed.
                checkError = ex;
                ProjectData.ClearProjectError();
            }
        }
    }
}
