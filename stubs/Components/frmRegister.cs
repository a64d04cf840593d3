// Stand-in for the licence component's registration dialog: a plain dialog saying that this copy
// is not registered and its trial is over. It accepts no key.
using System.Drawing;
using System.Windows.Forms;

namespace XMLConverter
{
    public class frmRegister : Form
    {
        public string curAppName = "";
        public string frmNumber = "";
        public int frmHeight;

        protected override void OnLoad(System.EventArgs e)
        {
            Text = curAppName + " - Registration";
            var label = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter,
                Text = "This copy is not registered and its trial period is over.\nNo registration key can be entered here." };
            var ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            Controls.Add(label);
            Controls.Add(ok);
            AcceptButton = ok;
            ClientSize = new Size(380, 140);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            base.OnLoad(e);
        }
    }
}
