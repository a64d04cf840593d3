using System.Windows.Forms;

namespace XMLConverter
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// frmOptions applies the grid settings it has just changed.
        /// </summary>
        internal void ApplyGridOptions() => ApplyGridSettings();
    }
}
