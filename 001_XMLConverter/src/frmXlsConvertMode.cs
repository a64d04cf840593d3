using System.Drawing;
using System.Windows.Forms;

namespace XMLConverter
{
    /// <summary>
    /// Asked before a workbook is opened: whether the sheets' first rows are column headers
    /// (GlobModl.allowHdr, which the caller builds the connection string from), and whether to
    /// ask again next time (GlobModl.XlsConvertMode).
    /// </summary>
    public class frmXlsConvertMode : Form
    {
        public frmXlsConvertMode()
        {
            Text = "Excel conversion mode";
            var hdr = new CheckBox { Text = "The first row of each sheet holds the column names", Checked = GlobModl.allowHdr, Location = new Point(12, 12), AutoSize = true };
            var ask = new CheckBox { Text = "Ask this every time a workbook is opened", Checked = GlobModl.XlsConvertMode, Location = new Point(12, 40), AutoSize = true };
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(262, 72) };
            ok.Click += (s, e) =>
            {
                GlobModl.allowHdr = hdr.Checked;
                GlobModl.XlsConvertMode = ask.Checked;
            };
            Controls.Add(hdr);
            Controls.Add(ask);
            Controls.Add(ok);
            AcceptButton = ok;
            ClientSize = new Size(350, 106);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ControlBox = false;
            StartPosition = FormStartPosition.CenterParent;
        }
    }
}
