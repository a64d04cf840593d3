/*
 * Shows a notice in an embedded browser, either from an HTML string or by loading a URL, with a
 * check box whose state is copied into the shared GlobModl.AnnonceDoNotShow flag. A caller sets
 * htmlBody or htmlUrl after construction and before the form loads. The Load handler, wired in the
 * constructor, then picks which one to show.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace XMLConverter
{
    [DesignerGenerated()]
    public class frmBrowser : System.Windows.Forms.Form
    {
        public frmBrowser()
        {
            Load += frmBrowser_Load;
            InitializeComponent();
            // Both start empty, so a form shown without setting either takes the body branch and
            // renders an empty string.
            htmlBody = string.Empty;
            htmlUrl = string.Empty;
        }

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.CheckBox _CheckBox1;
        public string htmlBody;
        public string htmlUrl;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmBrowser));
            WebBrowser1 = new System.Windows.Forms.WebBrowser();
            CheckBox1 = new System.Windows.Forms.CheckBox();
            SuspendLayout();
            // 
            // WebBrowser1
            // 
            WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill;
            WebBrowser1.Location = new System.Drawing.Point(0, 0);
            WebBrowser1.MinimumSize = new System.Drawing.Size(20, 20);
            WebBrowser1.Name = "WebBrowser1";
            WebBrowser1.Size = new System.Drawing.Size(958, 693);
            WebBrowser1.TabIndex = 1;
            WebBrowser1.Url = new System.Uri("", System.UriKind.Relative);
            // 
            // CheckBox1
            // 
            CheckBox1.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            CheckBox1.AutoSize = true;
            CheckBox1.BackColor = System.Drawing.Color.Transparent;
            CheckBox1.ForeColor = System.Drawing.SystemColors.HotTrack;
            CheckBox1.Location = new System.Drawing.Point(825, 676);
            CheckBox1.Name = "CheckBox1";
            CheckBox1.Size = new System.Drawing.Size(133, 17);
            CheckBox1.TabIndex = 2;
            CheckBox1.Text = "Do Not Show anymore";
            CheckBox1.UseVisualStyleBackColor = false;
            // 
            // frmBrowser
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(958, 693);
            Controls.Add(CheckBox1);
            Controls.Add(WebBrowser1);
            Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmBrowser";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            Text = "Northwind Annonce";
            ResumeLayout(false);
            PerformLayout();
        }

        internal virtual System.Windows.Forms.WebBrowser WebBrowser1 { [MethodImpl(MethodImplOptions.Synchronized)] get; [MethodImpl(MethodImplOptions.Synchronized)] set; }

        internal virtual System.Windows.Forms.CheckBox CheckBox1
        {
            [DebuggerNonUserCode]
            get
            {
                return _CheckBox1;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Moving the handler from the old control to the new one keeps exactly one
                // CheckedChanged subscription. Removal works with a fresh delegate because
                // delegates to the same method and target compare equal.
                EventHandler eventHandler = new EventHandler(CheckBox1_CheckedChanged);
                if (_CheckBox1 != null)
                    _CheckBox1.CheckedChanged -= eventHandler;
                _CheckBox1 = value;
                if (_CheckBox1 != null)
                    _CheckBox1.CheckedChanged += eventHandler;
            }
        }

        private void frmBrowser_Load(object sender, EventArgs e)
        {
            // An empty URL selects the HTML string; any other value is navigated to directly and
            // htmlBody is ignored.
            if (Operators.CompareString(htmlUrl, string.Empty, false) == 0)
            {
                WebBrowser1.Navigate("about:blank");
                WebBrowser1.Document.Write("<body></body>");
                WebBrowser1.DocumentText = htmlBody;
            }
            else
            {
                WebBrowser1.Navigate(htmlUrl);
            }
        }

        private void CheckBox1_CheckedChanged(object sender, EventArgs e)
        {
            // Written on every toggle, so unchecking clears the flag again.
            GlobModl.AnnonceDoNotShow = CheckBox1.Checked;
        }
    }
}
