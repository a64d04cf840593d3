/*
 * Edits one field's properties in a small fixed dialog with a field name box, a mapping type combo
 * box, a default value box, and Ok and Cancel buttons. The public Result flag tells the caller how
 * the dialog ended. It starts true; the Cancel button or Escape in any of the three inputs sets it
 * to false before closing, while Ok or Enter closes with it unchanged. Event handlers are attached
 * by the control properties' setters, which InitializeComponent triggers by assigning through
 * those properties. The form stores none of the entered values itself; they stay in the controls,
 * reachable through the internal properties.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace XMLConverter
{
    public class frmColumns : Form
    {
        private IContainer components;
        /// <summary>
        /// Stays true unless the user cancelled; closing the window any other way leaves it at its
        /// current value.
        /// </summary>
        public bool Result;
        private Panel panel1;
        private XPButton button1;
        private Label label1;
        private Label label2;
        private TextBox textBox1;
        private Label label3;
        private Label label4;
        private TextBox _txbxValue;
        private ComboBox comboBox1;
        private XPButton xpButton1;

        public frmColumns()
        {
            this.InitializeComponent();
            // Set after InitializeComponent so each new dialog starts in the accepted state.
            this.Result = true;
        }

        /// <summary>
        /// Releases the designer component container when disposing managed resources, then lets
        /// the base form clean up.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
                this.components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// The panel, text boxes, combo box and both buttons are assigned through their properties,
        /// so the setters wire KeyDown and Click handlers. The labels go straight to their fields
        /// and get no handlers.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.Panel1 = new Panel();
            this.ComboBox1 = new ComboBox();
            this.txbxValue = new TextBox();
            this.label4 = new Label();
            this.label3 = new Label();
            this.TextBox1 = new TextBox();
            this.label2 = new Label();
            this.label1 = new Label();
            this.Button1 = new XPButton();
            this.XpButton1 = new XPButton();
            this.Panel1.SuspendLayout();
            this.SuspendLayout();
            this.Panel1.BorderStyle = BorderStyle.Fixed3D;
            this.Panel1.Controls.AddRange(new Control[9]
            {
        this.xpButton1,
        this.comboBox1,
        this.txbxValue,
        this.label4,
        this.label3,
        this.textBox1,
        this.label2,
        this.label1,
        this.button1
            });
            this.Panel1.Dock = DockStyle.Fill;
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new Size(330, 166);
            this.Panel1.TabIndex = 0;
            this.comboBox1.Location = new Point(106, 58);
            this.comboBox1.Name = "ComboBox1";
            this.comboBox1.Size = new Size(215, 24);
            this.comboBox1.TabIndex = 1;
            this.comboBox1.Text = "ComboBox1";
            this.txbxValue.Location = new Point(106, 90);
            this.txbxValue.Name = "txbxValue";
            this.txbxValue.Size = new Size(215, 22);
            this.txbxValue.TabIndex = 2;
            this.txbxValue.Text = "";
            this.label4.Location = new Point(6, 93);
            this.label4.Name = "Label4";
            this.label4.Size = new Size(103, 19);
            this.label4.TabIndex = 5;
            this.label4.Text = "Default Value:";
            this.label3.Location = new Point(6, 62);
            this.label3.Name = "Label3";
            this.label3.Size = new Size(103, 19);
            this.label3.TabIndex = 4;
            this.label3.Text = "Mapping Type:";
            this.textBox1.Location = new Point(106, 27);
            this.textBox1.Name = "TextBox1";
            this.textBox1.Size = new Size(215, 22);
            this.textBox1.TabIndex = 0;
            this.textBox1.Text = "";
            this.label2.Location = new Point(6, 31);
            this.label2.Name = "Label2";
            this.label2.Size = new Size(103, 20);
            this.label2.TabIndex = 2;
            this.label2.Text = "Field Name:";
            this.label1.Dock = DockStyle.Top;
            this.label1.Name = "Label1";
            this.label1.Size = new Size(326, 30);
            this.label1.TabIndex = 1;
            this.label1.Text = "Label1";
            this.label1.TextAlign = ContentAlignment.TopCenter;
            this.button1.BackColor = SystemColors.Window;
            this.button1.ButtonTipText = "";
            this.button1.DialogResult = DialogResult.None;
            this.button1.Image = null;
            this.button1.ImageAlign = XPButton.ImageAligns.Left;
            this.button1.Location = new Point(196, 125);
            this.button1.Name = "Button1";
            this.button1.Size = new Size(100, 29);
            this.button1.TabIndex = 3;
            this.button1.Text = "Ok";
            this.xpButton1.BackColor = SystemColors.Window;
            this.xpButton1.ButtonTipText = "";
            this.xpButton1.DialogResult = DialogResult.None;
            this.xpButton1.Image = null;
            this.xpButton1.ImageAlign = XPButton.ImageAligns.Left;
            this.xpButton1.Location = new Point(30, 125);
            this.xpButton1.Name = "XpButton1";
            this.xpButton1.Size = new Size(100, 29);
            this.xpButton1.TabIndex = 6;
            this.xpButton1.Text = "Cacel";
            this.AutoScaleBaseSize = new Size(6, 15);
            this.ClientSize = new Size(330, 166);
            this.Controls.AddRange(new Control[1]
            {
        this.Panel1
            });
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.Name = "frmColumns";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Field Properties";
            this.Panel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        internal virtual Panel Panel1
        {
            [DebuggerNonUserCode]
            get
            {
                return this.panel1;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                this.panel1 = value;
            }
        }

        internal virtual XPButton Button1
        {
            [DebuggerNonUserCode]
            get
            {
                return this.button1;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Unsubscribes from the old button and subscribes to the new one, so swapping the
                // control never leaves two Click handlers; a null value just detaches.
                EventHandler eventHandler = new EventHandler(this.button1_Click);
                if (this.button1 != null)
                    this.button1.Click -= eventHandler;
                this.button1 = value;
                if (this.button1 == null)
                    return;
                this.button1.Click += eventHandler;
            }
        }

        internal virtual Label Label1
        {
            [DebuggerNonUserCode]
            get
            {
                return this.label1;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                this.label1 = value;
            }
        }

        internal virtual Label Label2
        {
            [DebuggerNonUserCode]
            get
            {
                return this.label2;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                this.label2 = value;
            }
        }

        internal virtual TextBox TextBox1
        {
            [DebuggerNonUserCode]
            get
            {
                return this.textBox1;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // Same swap pattern for KeyDown on the field name box, routed to OnKeyDown.
                KeyEventHandler keyEventHandler = new KeyEventHandler(this.OnKeyDown);
                if (this.textBox1 != null)
                    this.textBox1.KeyDown -= keyEventHandler;
                this.textBox1 = value;
                if (this.textBox1 == null)
                    return;
                this.textBox1.KeyDown += keyEventHandler;
            }
        }

        internal virtual Label Label3
        {
            [DebuggerNonUserCode]
            get
            {
                return this.label3;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                this.label3 = value;
            }
        }

        internal virtual Label Label4
        {
            [DebuggerNonUserCode]
            get
            {
                return this.label4;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                this.label4 = value;
            }
        }

        internal virtual TextBox txbxValue
        {
            [DebuggerNonUserCode]
            get
            {
                return this._txbxValue;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The default value box gets its own KeyDown handler, OnKeyDown2a, with the same
                // Enter and Escape behaviour.
                KeyEventHandler keyEventHandler = new KeyEventHandler(this.OnKeyDown2a);
                if (this._txbxValue != null)
                    this._txbxValue.KeyDown -= keyEventHandler;
                this._txbxValue = value;
                if (this._txbxValue == null)
                    return;
                this._txbxValue.KeyDown += keyEventHandler;
            }
        }

        internal virtual ComboBox ComboBox1
        {
            [DebuggerNonUserCode]
            get
            {
                return this.comboBox1;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // The mapping type combo box routes KeyDown to OnKeyDown2.
                KeyEventHandler keyEventHandler = new KeyEventHandler(this.OnKeyDown2);
                if (this.comboBox1 != null)
                    this.comboBox1.KeyDown -= keyEventHandler;
                this.comboBox1 = value;
                if (this.comboBox1 == null)
                    return;
                this.comboBox1.KeyDown += keyEventHandler;
            }
        }

        internal virtual XPButton XpButton1
        {
            [DebuggerNonUserCode]
            get
            {
                return this.xpButton1;
            }
            [MethodImpl(MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler eventHandler = new EventHandler(this.XpButton1_Click);
                if (this.xpButton1 != null)
                    this.xpButton1.Click -= eventHandler;
                this.xpButton1 = value;
                if (this.xpButton1 == null)
                    return;
                this.xpButton1.Click += eventHandler;
            }
        }

        /// <summary>
        /// Ok closes without touching Result, so a freshly constructed dialog reports true.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Enter accepts and Escape cancels from the field name box; any other key falls through to
        /// normal typing. Example: pressing Escape sets Result to false and then closes, so the
        /// caller sees a cancel.
        /// </summary>
        private void OnKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                this.Close();
            }
            else
            {
                if (e.KeyCode != Keys.Escape)
                    return;
                this.Result = false;
                this.Close();
            }
        }

        /// <summary>
        /// Identical key handling for the mapping type combo box, so Enter and Escape act the same
        /// whichever input has focus.
        /// </summary>
        private void OnKeyDown2(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                this.Close();
            }
            else
            {
                if (e.KeyCode != Keys.Escape)
                    return;
                this.Result = false;
                this.Close();
            }
        }

        /// <summary>
        /// Identical key handling for the default value box.
        /// </summary>
        private void OnKeyDown2a(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                this.Close();
            }
            else
            {
                if (e.KeyCode != Keys.Escape)
                    return;
                this.Result = false;
                this.Close();
            }
        }

        /// <summary>
        /// Cancel marks the result false before closing so the caller can tell it apart from Ok.
        /// </summary>
        private void XpButton1_Click(object sender, EventArgs e)
        {
            this.Result = false;
            this.Close();
        }
    }
}
