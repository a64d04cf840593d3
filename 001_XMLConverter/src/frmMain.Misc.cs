using System;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// The save dialog's OK (SaveTarget shows it, past the demo check): the XML view's text goes
        /// to the chosen file. A JSON file's target is always its XML (SaveTarget names it so), made
        /// anew by Create XML whatever the view shows.
        /// </summary>
        private void dlgSave_FileOk(object sender, CancelEventArgs e)
        {
            try
            {
                if (GlobModl.fType == 8) CreateXml();
                XMLVw.Save(dlgSave.FileName);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message + "\nFile cannot be saved!", "Error");
                ProjectData.ClearProjectError();
            }
        }

        // Toggle Source, Toggle Target, and the button that brings the hidden pane back.
        private void btnLeft_Click(object sender, EventArgs e) => TogglePane(1);
        private void btnRght_Click(object sender, EventArgs e) => TogglePane(2);
        private void btnSourceTarget_Click(object sender, EventArgs e) => TogglePane(hiddenPane);

        /// <summary>
        /// Gives the other pane the whole width when no pane is hidden, and otherwise brings the
        /// hidden one back. hiddenPane records which pane is hidden (1 source, 2 target) and
        /// hiddenPaneWidth its width, as frmMain_Closing reads them; btnSourceTarget, named after
        /// the hidden pane, shows meanwhile at the right end of the labels' row.
        /// </summary>
        private void TogglePane(int pane)
        {
            if (hiddenPane == 0)
            {
                hiddenPane = pane;
                hiddenPaneWidth = pane == 1 ? pnlLeft.Width : pnlRight.Width;
                pnlLeft.Width = pane == 1 ? 0 : checked(Width - 14);
                btnSourceTarget.Text = pane == 1 ? "Source" : "Target";
            }
            else
            {
                pnlLeft.Width = hiddenPane == 1 ? hiddenPaneWidth : checked(Width - hiddenPaneWidth - 11);
                hiddenPane = 0;
            }
            frmMain_Resize(this, EventArgs.Empty);
            btnSourceTarget.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            btnSourceTarget.Location = new System.Drawing.Point(checked(btnRght.Left - btnSourceTarget.Width - 4), checked(lblTarget.Top - 3));
            btnSourceTarget.Visible = hiddenPane != 0;
        }
    }
}
