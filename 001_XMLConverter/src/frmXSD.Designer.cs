#pragma warning disable 1591

namespace XMLConverter
{
    public partial class frmXSD : global::System.Windows.Forms.Form
    {

        // System.Windows.Forms.Form overrides dispose to clean up the component list.
        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(frmXSD));
            this.Panel1 = new global::System.Windows.Forms.Panel();
            this.btnOk = new XPButton();
            this.btnXSD = new XPButton();
            this.btnHelp = new XPButton();
            this.btnCancel = new XPButton();
            this.SuspendLayout();
            // 
            // Panel1
            // 
            this.Panel1.AutoSizeMode = global::System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Panel1.BorderStyle = global::System.Windows.Forms.BorderStyle.Fixed3D;
            this.Panel1.Dock = global::System.Windows.Forms.DockStyle.Top;
            this.Panel1.Location = new global::System.Drawing.Point(0, 0);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new global::System.Drawing.Size(504, 417);
            this.Panel1.TabIndex = 0;
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((global::System.Windows.Forms.AnchorStyles)((global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Left)));
            this.btnOk.BackColor = global::System.Drawing.SystemColors.Window;
            this.btnOk.ButtonTipText = "";
            this.btnOk.DialogResult = global::System.Windows.Forms.DialogResult.None;
            this.btnOk.Image = null;
            this.btnOk.ImageAlign = XPButton.ImageAligns.Left;
            this.btnOk.Location = new global::System.Drawing.Point(12, 428);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new global::System.Drawing.Size(53, 32);
            this.btnOk.TabIndex = 4;
            this.btnOk.Text = "Ok";
            // 
            // btnXSD
            // 
            this.btnXSD.Anchor = ((global::System.Windows.Forms.AnchorStyles)((global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right)));
            this.btnXSD.BackColor = global::System.Drawing.SystemColors.Window;
            this.btnXSD.ButtonTipText = "";
            this.btnXSD.DialogResult = global::System.Windows.Forms.DialogResult.None;
            this.btnXSD.Image = ((global::System.Drawing.Image)(resources.GetObject("btnXSD.Image")));
            this.btnXSD.ImageAlign = XPButton.ImageAligns.Left;
            this.btnXSD.Location = new global::System.Drawing.Point(207, 428);
            this.btnXSD.Name = "btnXSD";
            this.btnXSD.Size = new global::System.Drawing.Size(143, 32);
            this.btnXSD.TabIndex = 1;
            this.btnXSD.Text = "Open XSD schema";
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((global::System.Windows.Forms.AnchorStyles)((global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.BackColor = global::System.Drawing.SystemColors.Window;
            this.btnHelp.ButtonTipText = "";
            this.btnHelp.DialogResult = global::System.Windows.Forms.DialogResult.None;
            this.btnHelp.Image = null;
            this.btnHelp.ImageAlign = XPButton.ImageAligns.Left;
            this.btnHelp.Location = new global::System.Drawing.Point(363, 428);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new global::System.Drawing.Size(53, 32);
            this.btnHelp.TabIndex = 4;
            this.btnHelp.Text = "Help";
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((global::System.Windows.Forms.AnchorStyles)((global::System.Windows.Forms.AnchorStyles.Bottom | global::System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.BackColor = global::System.Drawing.SystemColors.Window;
            this.btnCancel.ButtonTipText = "";
            this.btnCancel.DialogResult = global::System.Windows.Forms.DialogResult.None;
            this.btnCancel.Image = null;
            this.btnCancel.ImageAlign = XPButton.ImageAligns.Left;
            this.btnCancel.Location = new global::System.Drawing.Point(427, 428);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new global::System.Drawing.Size(65, 32);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            // 
            // frmXSD
            // 
            this.AutoScaleDimensions = new global::System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new global::System.Drawing.Size(504, 470);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnXSD);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.Panel1);
            this.Icon = ((global::System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmXSD";
            this.StartPosition = global::System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "XSD schema mapped conversion";
            this.ResumeLayout(false);

        }

        internal virtual global::System.Windows.Forms.Panel Panel1
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return __Panel1;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                __Panel1 = value;
            }
        }
        private global::System.Windows.Forms.Panel __Panel1;

        internal virtual XPButton btnOk
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return __btnOk;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler handler = new global::System.EventHandler(this.btnOk_Click);
                if (__btnOk != null)
                {
                    __btnOk.Click -= handler;
                }
                __btnOk = value;
                if (__btnOk != null)
                {
                    __btnOk.Click += handler;
                }
            }
        }
        private XPButton __btnOk;

        internal virtual XPButton btnXSD
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return __btnXSD;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler handler = new global::System.EventHandler(this.btnXSD_Click);
                if (__btnXSD != null)
                {
                    __btnXSD.Click -= handler;
                }
                __btnXSD = value;
                if (__btnXSD != null)
                {
                    __btnXSD.Click += handler;
                }
            }
        }
        private XPButton __btnXSD;

        internal virtual XPButton btnHelp
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return __btnHelp;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler handler = new global::System.EventHandler(this.btnHelp_Click);
                if (__btnHelp != null)
                {
                    __btnHelp.Click -= handler;
                }
                __btnHelp = value;
                if (__btnHelp != null)
                {
                    __btnHelp.Click += handler;
                }
            }
        }
        private XPButton __btnHelp;

        internal virtual XPButton btnCancel
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return __btnCancel;
            }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                global::System.EventHandler handler = new global::System.EventHandler(this.btnCancel_Click);
                if (__btnCancel != null)
                {
                    __btnCancel.Click -= handler;
                }
                __btnCancel = value;
                if (__btnCancel != null)
                {
                    __btnCancel.Click += handler;
                }
            }
        }
        private XPButton __btnCancel;
    }
}
