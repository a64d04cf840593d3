/*
 * A small date-filter dialog that reads and rewrites the public string Xpresn. On load it fills
 * both operator combo boxes with six comparison operators. If Xpresn is non-empty, it splits the
 * string on "^and^" and "^|^" to put an operator and a date back into each combo/text pair. Set
 * Filter rebuilds Xpresn from the pairs and closes, Clear empties all four inputs, and Cancel
 * closes without touching Xpresn. Xpresn is only read during Load, so it has to be assigned before
 * the form is shown.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;

namespace XMLConverter
{
	public class frmFilterDate : System.Windows.Forms.Form
	{
		#region Constructor

		public frmFilterDate()
		{
			// Load is subscribed here but only fires when the form is first shown, after
			// InitializeComponent has created the combo and text boxes the handler uses.
			Load += new System.EventHandler(frmFilterDate_Load);
			// This call is required by the Windows Form Designer.
			InitializeComponent();
		}
		#endregion

		#region " Windows Form Designer generated code "

		//Form overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		#region Controls

		private System.Windows.Forms.Panel _Panel1;
		private System.Windows.Forms.Label _Label1;
		private System.Windows.Forms.Label _Label2;
		private System.Windows.Forms.Label _Label3;
		private System.Windows.Forms.Button _btnFilter;
		private System.Windows.Forms.Button _btnClose;
		private System.Windows.Forms.ComboBox _ComboBox1;
		private System.Windows.Forms.ComboBox _ComboBox2;
		private XMLConverter.DateTimeTextBox _TextBox1;
		private XMLConverter.DateTimeTextBox _TextBox2;
		private System.Windows.Forms.Button _btnClear;

		internal virtual System.Windows.Forms.Panel Panel1 {
			get {
				return _Panel1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_Panel1 = value;
			}
		}

		internal virtual System.Windows.Forms.Label Label1 {
			get {
				return _Label1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_Label1 = value;
			}
		}

		internal virtual System.Windows.Forms.Label Label2 {
			get {
				return _Label2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_Label2 = value;
			}
		}

		internal virtual System.Windows.Forms.Label Label3 {
			get {
				return _Label3;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_Label3 = value;
			}
		}

		internal virtual System.Windows.Forms.Button btnFilter {
			get {
				return _btnFilter;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// The setter moves btn_Click from the old button to the new one, so reassigning
				// the control never leaves two buttons raising the handler. Removal works because
				// a new delegate with the same target and method compares equal.
				EventHandler handler = new EventHandler(btn_Click);
				if (_btnFilter != null) {
					_btnFilter.Click -= handler;
				}
				_btnFilter = value;
				if (_btnFilter != null) {
					_btnFilter.Click += handler;
				}
			}
		}

		internal virtual System.Windows.Forms.Button btnClose {
			get {
				return _btnClose;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// btnClose also routes to btn_Click, which tells the buttons apart by their Name
				// property rather than by their variable.
				EventHandler handler = new EventHandler(btn_Click);
				if (_btnClose != null) {
					_btnClose.Click -= handler;
				}
				_btnClose = value;
				if (_btnClose != null) {
					_btnClose.Click += handler;
				}
			}
		}

		internal virtual System.Windows.Forms.ComboBox ComboBox1 {
			get {
				return _ComboBox1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_ComboBox1 = value;
			}
		}

		internal virtual System.Windows.Forms.ComboBox ComboBox2 {
			get {
				return _ComboBox2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				_ComboBox2 = value;
			}
		}

	    internal virtual XMLConverter.DateTimeTextBox TextBox1 {
			get {
			    return _TextBox1;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
			    _TextBox1 = value;
			}
		}

	    internal virtual XMLConverter.DateTimeTextBox TextBox2 {
			get {
			    return _TextBox2;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
			    _TextBox2 = value;
			}
		}

		internal virtual System.Windows.Forms.Button btnClear {
			get {
				return _btnClear;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				// btnClear shares the same btn_Click handler, matched on the Name "btnClear".
				EventHandler handler = new EventHandler(btn_Click);
				if (_btnClear != null) {
					_btnClear.Click -= handler;
				}
				_btnClear = value;
				if (_btnClear != null) {
					_btnClear.Click += handler;
				}
			}
		}
		#endregion

		//Required by the Windows Form Designer
		private System.ComponentModel.IContainer components;

		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
        [DebuggerStepThrough]
		private void InitializeComponent()
		{
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmFilterDate));

			Panel1 = new System.Windows.Forms.Panel();
			btnClear = new System.Windows.Forms.Button();

			TextBox2 = new DateTimeTextBox();
			TextBox1 = new DateTimeTextBox();

			ComboBox2 = new System.Windows.Forms.ComboBox();

			ComboBox1 = new System.Windows.Forms.ComboBox();

			Label3 = new System.Windows.Forms.Label();
			Label2 = new System.Windows.Forms.Label();
			Label1 = new System.Windows.Forms.Label();
			btnFilter = new System.Windows.Forms.Button();
			btnClose = new System.Windows.Forms.Button();
			Panel1.SuspendLayout();
			this.SuspendLayout();

			Panel1.BorderStyle = BorderStyle.Fixed3D;
			Panel1.Controls.AddRange(new System.Windows.Forms.Control[] { btnClear, TextBox2, TextBox1, ComboBox2, ComboBox1, Label3, Label2, Label1, btnFilter, btnClose });
			Panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			Panel1.Name = "Panel1";
			Panel1.Size = new System.Drawing.Size(210, 123);
			Panel1.TabIndex = 0;

			btnClear.BackColor = SystemColors.Window;
			btnClear.DialogResult = System.Windows.Forms.DialogResult.None;
			btnClear.Image = null;
			btnClear.Location = new System.Drawing.Point(74, 90);
			btnClear.Name = "btnClear";
			btnClear.Size = new System.Drawing.Size(60, 25);
			btnClear.TabIndex = 6;
			btnClear.Text = "Clear";

			TextBox2.DefaultValue = null;
			TextBox2.DelimiterChar = "/";
			TextBox2.ErrMessageVisible = true;
			TextBox2.Location = new System.Drawing.Point(104, 58);
			TextBox2.Name = "TextBox2";
			TextBox2.notEmptyOnly = false;
			TextBox2.ProblemColor = System.Drawing.Color.Empty;
			TextBox2.Size = new System.Drawing.Size(93, 20);
			TextBox2.Stencil = DateTimeTextBox.Stencils.MMDDYYYY;
			TextBox2.TabIndex = 3;
			TextBox2.Text = "";

			TextBox1.DefaultValue = null;
			TextBox1.DelimiterChar = "/";
			TextBox1.ErrMessageVisible = true;
			TextBox1.Location = new System.Drawing.Point(104, 8);
			TextBox1.Name = "TextBox1";
			TextBox1.notEmptyOnly = false;
			TextBox1.ProblemColor = System.Drawing.Color.Empty;
			TextBox1.Size = new System.Drawing.Size(93, 20);
			TextBox1.Stencil = DateTimeTextBox.Stencils.MMDDYYYY;
			TextBox1.TabIndex = 1;
			TextBox1.Text = "";

			ComboBox2.Location = new System.Drawing.Point(48, 58);
			ComboBox2.Name = "ComboBox2";
			ComboBox2.Size = new System.Drawing.Size(45, 21);
			ComboBox2.TabIndex = 2;

			ComboBox1.Location = new System.Drawing.Point(48, 8);
			ComboBox1.Name = "ComboBox1";
			ComboBox1.Size = new System.Drawing.Size(45, 21);
			ComboBox1.TabIndex = 0;

			Label3.Location = new System.Drawing.Point(8, 60);
			Label3.Name = "Label3";
			Label3.Size = new System.Drawing.Size(40, 16);
			Label3.TabIndex = 2;
			Label3.Text = "Value";

			Label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			Label2.Location = new System.Drawing.Point(8, 35);
			Label2.Name = "Label2";
			Label2.Size = new System.Drawing.Size(40, 16);
			Label2.TabIndex = 1;
			Label2.Text = "AND";

			Label1.Location = new System.Drawing.Point(8, 10);
			Label1.Name = "Label1";
			Label1.Size = new System.Drawing.Size(40, 16);
			Label1.TabIndex = 0;
			Label1.Text = "Value";

			btnFilter.BackColor = SystemColors.Window;
			btnFilter.DialogResult = System.Windows.Forms.DialogResult.None;
			btnFilter.Image = null;
			btnFilter.Location = new System.Drawing.Point(6, 90);
			btnFilter.Name = "btnFilter";
			btnFilter.Size = new System.Drawing.Size(60, 25);
			btnFilter.TabIndex = 4;
			btnFilter.Text = "Set Filter";

			btnClose.BackColor = SystemColors.Window;
			btnClose.DialogResult = System.Windows.Forms.DialogResult.None;
			btnClose.Image = null;
			btnClose.Location = new System.Drawing.Point(142, 90);
			btnClose.Name = "btnClose";
			btnClose.Size = new System.Drawing.Size(60, 25);
			btnClose.TabIndex = 5;
			btnClose.Text = "Cancel";

			AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			ClientSize = new System.Drawing.Size(210, 123);
			Controls.AddRange(new System.Windows.Forms.Control[] { Panel1 });
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			MaximizeBox = false;
			Name = "frmFilterDate";
			StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			Panel1.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

        /// <summary>
        /// Both combo boxes get the same six operators on every load. The existing filter is then
        /// parsed back into the controls so that reopening the dialog shows the current filter.
        /// </summary>
        private void frmFilterDate_Load(object sender, EventArgs e)
        {
            // Values List
            ComboBox1.Items.Add("=");
            ComboBox1.Items.Add("<");
            ComboBox1.Items.Add("<=");
            ComboBox1.Items.Add(">");
            ComboBox1.Items.Add(">=");
            ComboBox1.Items.Add("<>");
            ComboBox2.Items.Add("=");
            ComboBox2.Items.Add("<");
            ComboBox2.Items.Add("<=");
            ComboBox2.Items.Add(">");
            ComboBox2.Items.Add(">=");
            ComboBox2.Items.Add("<>");

            // Parse the filter and show the values in the Textboxes
            if (Operators.CompareString(Xpresn, "", false) != 0)
            {
                string s;
                // Only the text before "^and^" belongs to the first clause. For
                // ">=^|^'A'^and^<^|^'B'", s becomes ">=^|^'A'".
                if (Strings.InStr(Xpresn, "^and^") > 0)
                {
                    s = Strings.Mid(Xpresn, 1, Strings.InStr(Xpresn, "^and^") - 1);
                }
                else
                {
                    s = Xpresn;
                }
                // The operator is everything before "^|^", so ">=^|^'A'" gives ">=".
                ComboBox1.Text = Strings.Mid(s, 1, Strings.InStr(s, "^|^") - 1);
                // The value starts 3 characters past "^|^", and Replace strips the single quotes
                // that Set Filter wrapped around it, so "'A'" becomes "A".
                TextBox1.Text = Strings.Replace(Strings.Mid(s, Strings.InStr(s, "^|^") + 3), "'", "", 1);

                if (Strings.InStr(Xpresn, "^and^") > 0)
                {
                    // Adding 5 skips the five characters of "^and^", which leaves "<^|^'B'" for
                    // the second pair in the example.
                    s = Strings.Mid(Xpresn, Strings.InStr(Xpresn, "^and^") + 5);
                    ComboBox2.Text = Strings.Mid(s, 1, Strings.InStr(s, "^|^") - 1);
                    TextBox2.Text = Strings.Replace(Strings.Mid(s, Strings.InStr(s, "^|^") + 3), "'", "", 1);
                }
            }
        }

        #region Methods

        private void btn_Click(object sender, System.EventArgs e)
        {
            try
            {
                var pressedButton = (System.Windows.Forms.Button)sender;

                // Dispatch is on the Name assigned in InitializeComponent, so renaming a button
                // there without changing these cases would make its click do nothing.
                switch (pressedButton.Name ?? "")
                {
                    //close the form.  
                    case "btnClose":
                        {
                            Close();
                            break;
                        }

                    case "btnClear":
                        {
                            // Clear values in comboboxes and textboxes
                            ComboBox1.Text = "";
                            TextBox1.Text = "";
                            ComboBox2.Text = "";
                            TextBox2.Text = "";
                            break;
                        }

                    case "btnFilter":
                        {
                            // Xpresn is cleared first, so pressing Set Filter with an incomplete
                            // first pair closes the dialog with an empty filter.
                            Xpresn = "";
                            if (Operators.CompareString(ComboBox1.Text, "", false) != 0 && Operators.CompareString(TextBox1.Text, "", false) != 0)
                            {
                                Xpresn = ComboBox1.Text + "^|^'" + TextBox1.Text + "'";
                                // The second clause is appended only when the first one is
                                // complete. A filled second pair with an empty first pair is
                                // dropped.
                                if (Operators.CompareString(ComboBox2.Text, "", false) != 0 && Operators.CompareString(TextBox2.Text, "", false) != 0)
                                {
                                    // The result has the form op^|^'value'^and^op^|^'value', which
                                    // is exactly the form the Load handler parses.
                                    Xpresn = Xpresn + "^and^" + ComboBox2.Text + "^|^'" + TextBox2.Text + "'";
                                }
                            }
                            Close();
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                // Any exception from a click is recorded and immediately cleared, so a failing
                // click leaves the dialog open with no message.
                ProjectData.SetProjectError(ex);
                Exception x = ex;
                ProjectData.ClearProjectError();
            }
        }
        #endregion
        /// <summary>
        /// Xpresn holds either "" (no filter) or one or two clauses of the form op^|^'value' joined
        /// by ^and^. It is read in Load and written only by Set Filter.
        /// </summary>
        public string Xpresn;
    }
}
