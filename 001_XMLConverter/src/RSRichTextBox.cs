using Microsoft.VisualBasic.CompilerServices;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;


namespace XMLConverter
{
    public class RSRichTextBox : RichTextBox
    {
        public int PreProcessKey;

        private bool _notEmptyOnly;

        private Color _problemColor;

        public RSRichTextBox()
        {
            this.PreProcessKey = 0;
            this._notEmptyOnly = false;
            // Color.Empty means no problem colour has been set.
            this._problemColor = Color.Empty;
        }

        public bool notEmptyOnly
        {
            get
            {
                return this._notEmptyOnly;
            }
            set
            {
                this._notEmptyOnly = value;
            }
        }

        public Color ProblemColor
        {
            get
            {
                return this._problemColor;
            }
            set
            {
                this._problemColor = value;
            }
        }

        /// <summary>
        /// Stores the WParam of every key message this control receives, so PreProcessKey holds the
        /// code of the latest one; the message then takes its usual way (key preview, key events).
        /// </summary>
        protected override bool ProcessKeyMessage(ref Message m)
        {
            this.PreProcessKey = m.WParam.ToInt32();
            return base.ProcessKeyMessage(ref m);
        }
    }
}
