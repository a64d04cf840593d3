using System.Drawing;
using System.Windows.Forms;

namespace XMLConverter
{
    /// <summary>
    /// Image button of the toolbars and dialogs, with its own tooltip. Each ImageAligns value is
    /// the ContentAlignment it stands for, so it converts with a cast.
    /// </summary>
    public class XPButton : Button
    {
        public enum ImageAligns
        {
            Left = ContentAlignment.MiddleLeft
        }

        private readonly ToolTip tip = new ToolTip();
        private string _ButtonTipText = "";

        public string ButtonTipText
        {
            get
            {
                return _ButtonTipText;
            }
            set
            {
                _ButtonTipText = value;
                tip.SetToolTip(this, value);
            }
        }

        public new ImageAligns ImageAlign
        {
            get
            {
                return (ImageAligns)base.ImageAlign;
            }
            set
            {
                base.ImageAlign = (ContentAlignment)value;
            }
        }
    }
}
