using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    /// <summary>
    /// Edits the "Micros": commands the command-line converter runs on the target file after a
    /// conversion. They are stored as the console reads them with GetAllSettings("XMLConverter",
    /// "Micros"): the key starts with "1" for an active command ("0" otherwise), and the value is
    /// "name | command" with every space written as "*". The console runs the first active one.
    /// </summary>
    public class frmMicros : Form
    {
        private readonly DataGridView grid = new DataGridView { Dock = DockStyle.Fill, AllowUserToAddRows = true };

        public frmMicros()
        {
            Text = "Micros";
            grid.Columns.Add(new DataGridViewCheckBoxColumn { Name = "Active", HeaderText = "Active", Width = 50 });
            grid.Columns.Add(new DataGridViewTextBoxColumn { Name = "MicroName", HeaderText = "Name", Width = 120 });
            grid.Columns.Add(new DataGridViewTextBoxColumn { Name = "Command", HeaderText = "Command (the target file is added to it)", AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill });
            try
            {
                string[,] micros = Interaction.GetAllSettings("XMLConverter", "Micros");
                for (int j = 0; micros != null && j <= micros.GetUpperBound(0); j++)
                {
                    string value = Strings.Replace(micros[j, 1], "*", " ");
                    int sep = Strings.InStr(value, " | ");
                    grid.Rows.Add(Strings.Mid(micros[j, 0], 1, 1) == "1", sep > 0 ? Strings.Mid(value, 1, sep - 1) : "", Strings.Mid(value, sep > 0 ? sep + 3 : 1));
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            Controls.Add(grid);
            frmOptions.AddOkCancelBar(this, 510, btnOk_Click);
            ClientSize = new Size(510, 220);
            StartPosition = FormStartPosition.CenterParent;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            grid.EndEdit();
            try
            {
                Interaction.DeleteSetting("XMLConverter", "Micros");
            }
            catch (Exception ex)
            {
                // No "Micros" section yet.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            int i = 0;
            foreach (DataGridViewRow row in grid.Rows)
            {
                string command = Conversions.ToString(row.Cells["Command"].Value);
                if (row.IsNewRow || Strings.Trim(command) == "")
                    continue;
                i++;
                Interaction.SaveSetting("XMLConverter", "Micros",
                    (Conversions.ToBoolean(row.Cells["Active"].Value ?? false) ? "1" : "0") + i,
                    Strings.Replace(Conversions.ToString(row.Cells["MicroName"].Value) + " | " + Strings.Trim(command), " ", "*"));
            }
            Close();
        }
    }
}
