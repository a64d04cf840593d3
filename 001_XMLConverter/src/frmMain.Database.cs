using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace XMLConverter
{
	// Connecting to a database (File > Connect to Database): the pieces OpenDatabase and the tree's
	// menu call.
	public partial class frmMain
	{
		// ODBC: SystemXML.exe has written the DSN's table to TEMP.csv, which loads as a text source;
		// a named file makes Load_Data convert it with Txt2Mdb(ODBC) and label the tree with the DSN.
		private void OpenCsvFile(string path) => Load_Data(path);

		// Create Table, as CreateNewView does for a view: the name from frmNewView, then the Script
		// tab holds a CREATE TABLE statement for the user to complete and Run.
		private void mnuCreateTable_Click(object sender, EventArgs e)
		{
			frmNewView newTable = new frmNewView();
			newTable.Text = "New Table";
			newTable.ShowDialog();
			newTable.Dispose();
			if (!newTable.frmReturn || newTable.NewViewName == "")
			{
				return;
			}
			GlobModl.tableName = GlobModl.dbType == 0 ? Strings.UCase(newTable.NewViewName) : newTable.NewViewName;
			TabControl1.SelectedTab = TabPage2;
			pnlScript.Visible = true;
			btnScript.Visible = true;
			btnScript.Text = "Run";
			lblScript.Text = "Table - " + GlobModl.tableName;
			rchScript.Text = "create table " + GlobModl.tableName + " (...)";
			rchScript.Height = checked(pnlScript.Height - 23);
			rchScript.Focus();
		}
	}
}
