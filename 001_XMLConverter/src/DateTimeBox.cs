using System.Windows.Forms;

namespace XMLConverter
{
    /// <summary>
    /// Date/time box: hosts a DateTimeTextBox and the AM/PM label that the 12-hour stencils show
    /// and toggle.
    /// </summary>
    public class DateTimeBox : UserControl
    {
        public DateTimeTextBox TextBox = new DateTimeTextBox { Dock = DockStyle.Fill };
        public Label AMPM = new Label { Text = "AM", Visible = false, Dock = DockStyle.Right, Width = 26, TextAlign = System.Drawing.ContentAlignment.MiddleCenter };

        public DateTimeBox()
        {
            Height = TextBox.Height;
            Controls.Add(TextBox);
            Controls.Add(AMPM);
        }
    }
}
