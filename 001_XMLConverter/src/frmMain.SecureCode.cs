/*
 * Checks that the program runs on the machine it was set up for by comparing a drive's total size
 * and serial number, read through the Scripting FileSystemObject, with two values encoded in
 * GlobModl.HelpDoc. A click handler opens the secure-code form. IsAuthorizedInstallation shows a
 * message box and returns false at the first failed check.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Scripting;
using frmSecureCode = ConsoleApp.frmSecureCode; // the console part's form, used by name
namespace XMLConverter
{
	public partial class frmMain : Form
	{
		/// <summary>
		/// Returns true only when the drive is ready, is fixed, and both its size and its serial
		/// number match the two fields decoded from HelpDoc.
		/// </summary>
		private bool IsAuthorizedInstallation()
		{
			bool authorized = false;
			string driveLetter = "";
			string reversedSerial = "";
			string sizeCode = "";
			string serialCode = "";
			FileSystemObject fso = (FileSystemObject)Microsoft.VisualBasic.Interaction.CreateObject("Scripting.FileSystemObject");
			
			try
			{
				// The drive letter is the first HelpDoc character shifted down one code, so 'D'
				// selects drive C. A drive that cannot be found throws and lands in the catch.
				driveLetter = fso.Drives[((char)(Microsoft.VisualBasic.Strings.Asc(GlobModl.HelpDoc[0]) - 1)).ToString()].DriveLetter;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				MessageBox.Show("This software is not valid for your computer!\nProbably, you have changed configuration of your computer.", "XML Converter: NOT AUTHORIZED INSTALLATION!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
				ProjectData.ClearProjectError();
				return authorized;
			}
			
			if (!fso.Drives[driveLetter].IsReady)
			{
				MessageBox.Show("Your system is not ready!", "XML Converter: NOT AUTHORIZED INSTALLATION!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
				return authorized;
			}
			
			if (fso.Drives[driveLetter].DriveType != DriveTypeConst.Fixed)
			{
				MessageBox.Show("Your system is not ready! There is not HARD drive!", "XML Converter: NOT AUTHORIZED INSTALLATION!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
				return authorized;
			}
			
			// Drops the drive-letter character. Both loops consume cod from the front, so the
			// second loop starts right after the first separator.
			string cod = Microsoft.VisualBasic.Strings.Mid(GlobModl.HelpDoc, 2);
			sizeCode = "";
			
			while (cod.Length > 0)
			{
				string hex = Strings.Asc(cod[0]).ToString();
				cod = cod.Substring(1);
				
				// Code 100 ends a field and is not kept.
				if (double.Parse(hex) == 100)
				{
					break;
				}
				else if ((double.Parse(hex) > 64 && double.Parse(hex) < 91) || (double.Parse(hex) > 96 && double.Parse(hex) < 123))
				{
					// A letter (codes 65-90 or 97-122) is appended as its decimal code, and any
					// other character, such as a digit, is appended as itself, so "A7" decodes to
					// "657".
					sizeCode = sizeCode + hex;
				}
				else
				{
					sizeCode = sizeCode + Strings.Chr(int.Parse(hex)).ToString();
				}
			}
			
			while (cod.Length > 0)
			{
				string hex = Strings.Asc(cod[0]).ToString();
				cod = cod.Substring(1);
				
				if (double.Parse(hex) == 100)
				{
					break;
				}
				else if ((double.Parse(hex) > 64 && double.Parse(hex) < 91) || (double.Parse(hex) > 96 && double.Parse(hex) < 123))
				{
					serialCode = serialCode + hex;
				}
				else
				{
					serialCode = serialCode + Strings.Chr(int.Parse(hex)).ToString();
				}
			}
			
			// Reverses serialCode, turning "123" into "321", before it is compared with the
			// absolute drive serial number.
			reversedSerial = "";
			int aux = serialCode.Length;
			for (int i = 1; i <= aux; i++)
			{
				reversedSerial = reversedSerial + serialCode.Substring(serialCode.Length - i, 1);
			}
			
			// The size is compared as a number, but the serial is compared as text.
			if (Conversions.ToLong(sizeCode) == Conversions.ToDouble(fso.Drives[driveLetter].TotalSize) && reversedSerial == Math.Abs(fso.Drives[driveLetter].SerialNumber).ToString())
			{
				authorized = true;
			}
			
			return authorized;
		}
		
		/// <summary>
		/// Each click creates and shows a new, non-modal secure-code form.
		/// </summary>
		private void SecureCode_Click(object sender, EventArgs e)
		{
			frmSecureCode secureCodeForm = new frmSecureCode();
			secureCodeForm.curAppName = "XML Converter";
			secureCodeForm.frmNumber = "48572";
			secureCodeForm.Show();
		}
	}
}
