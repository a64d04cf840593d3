/*
 * A small fixed dialog for building a numeric filter of one or two conditions, each made of a
 * comparison operator and a value. The caller sets the public Xpresn string before showing the
 * form. On Load that string is split back into the two operator/value pairs. The Set Filter button
 * rebuilds it from the controls and closes the form, so the caller reads Xpresn after the dialog
 * closes. The encoded form is operator, "^|^", value, optionally followed by "^and^" and a second
 * pair in the same shape.
 */
namespace XMLConverter
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Drawing;
	using System.Resources;
	using System.Runtime.CompilerServices;
	using System.Threading;
	using System.Windows.Forms;
	using Microsoft.VisualBasic;
	using Microsoft.VisualBasic.CompilerServices;

	public class frmFilterNumeric : Form
	{
		private IContainer components;

		[AccessedThroughProperty("Panel1")]
		private Panel _Panel1;

		[AccessedThroughProperty("Label1")]
		private Label _Label1;

		[AccessedThroughProperty("Label2")]
		private Label _Label2;

		[AccessedThroughProperty("Label3")]
		private Label _Label3;

		[AccessedThroughProperty("btnFilter")]
		private Button _btnFilter;

		[AccessedThroughProperty("btnClose")]
		private Button _btnClose;

		[AccessedThroughProperty("ComboBox1")]
		private ComboBox _ComboBox1;

		[AccessedThroughProperty("ComboBox2")]
		private ComboBox _ComboBox2;

		[AccessedThroughProperty("TextBox1")]
		private NumericTextBox _TextBox1;

		[AccessedThroughProperty("TextBox2")]
		private NumericTextBox _TextBox2;

		[AccessedThroughProperty("btnClear")]
		private Button _btnClear;

		/// <summary>
		/// Holds the encoded filter both on input and on output; an empty string means no filter.
		/// </summary>
		public string Xpresn;

		/// <summary>
		/// Static and shared by every instance of the form; it holds only weak references, so
		/// listed forms can still be collected.
		/// </summary>
		private static List<WeakReference> __ENCList = new List<WeakReference>();

		[DebuggerNonUserCode]
		private static void __ENCAddToList(object value)
		{
			int objectValue;
			int num;
			WeakReference weakReference;
			List<WeakReference> obj = __ENCList;
			checked
			{
				// The lock is needed because the list is static and any instance may add to it.
				Monitor.Enter(obj);
				try
				{
					// Pruning runs only when the list is full, just before Add would grow the
					// array. For example, with Count and Capacity both 4 and two entries alive,
					// the list shrinks to 2 and then takes the new entry.
					if (__ENCList.Count == __ENCList.Capacity)
					{
						num = 0;
						int num2 = unchecked(__ENCList.Count - 1);
						for (objectValue = 0; objectValue <= num2; objectValue++)
						{
							weakReference = __ENCList[objectValue];
							if (weakReference.IsAlive)
							{
								// Live entries are moved down to index num, so num ends up as the
								// count of survivors.
								if (objectValue != num)
								{
									__ENCList[num] = __ENCList[objectValue];
								}
								num = unchecked(num + 1);
							}
						}
						int num3 = unchecked(__ENCList.Count - num);
						// Drops the tail of dead entries left behind the survivors.
						__ENCList.RemoveRange(num, num3);
						__ENCList.Capacity = __ENCList.Count;
					}
					__ENCList.Add(new WeakReference(RuntimeHelpers.GetObjectValue(value)));
				}
				finally
				{
					Monitor.Exit(obj);
				}
			}
		}

		public frmFilterNumeric()
		{
			// The Load handler parses Xpresn, so the caller can still set that field after
			// construction as long as it does so before the form loads.
			base.Load += new EventHandler(this.frmFilterNumeric_Load);
			__ENCAddToList(this);
			this.InitializeComponent();
		}

		[DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (!((this.components == null) ? true : false))
				{
					this.components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		internal virtual Panel Panel1
		{
			[DebuggerNonUserCode]
			get
			{
				return this._Panel1;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._Panel1 = value;
			}
		}

		internal virtual Label Label1
		{
			[DebuggerNonUserCode]
			get
			{
				return this._Label1;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._Label1 = value;
			}
		}

		internal virtual Label Label2
		{
			[DebuggerNonUserCode]
			get
			{
				return this._Label2;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._Label2 = value;
			}
		}

		internal virtual Label Label3
		{
			[DebuggerNonUserCode]
			get
			{
				return this._Label3;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._Label3 = value;
			}
		}

		internal virtual Button btnFilter
		{
			[DebuggerNonUserCode]
			get
			{
				return this._btnFilter;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				// All three button setters move one shared Button_Click handler from the old
				// button to the new one. Button_Click then tells the buttons apart by their Name.
				EventHandler value2 = new EventHandler(this.Button_Click);
				if (!((this._btnFilter == null) ? true : false))
				{
					this._btnFilter.Click -= value2;
				}
				this._btnFilter = value;
				if (!((this._btnFilter == null) ? true : false))
				{
					this._btnFilter.Click += value2;
				}
			}
		}

		internal virtual Button btnClose
		{
			[DebuggerNonUserCode]
			get
			{
				return this._btnClose;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(this.Button_Click);
				if (!((this._btnClose == null) ? true : false))
				{
					this._btnClose.Click -= value2;
				}
				this._btnClose = value;
				if (!((this._btnClose == null) ? true : false))
				{
					this._btnClose.Click += value2;
				}
			}
		}

		internal virtual ComboBox ComboBox1
		{
			[DebuggerNonUserCode]
			get
			{
				return this._ComboBox1;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._ComboBox1 = value;
			}
		}

		internal virtual ComboBox ComboBox2
		{
			[DebuggerNonUserCode]
			get
			{
				return this._ComboBox2;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._ComboBox2 = value;
			}
		}

		internal virtual NumericTextBox TextBox1
		{
			[DebuggerNonUserCode]
			get
			{
				return this._TextBox1;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._TextBox1 = value;
			}
		}

		internal virtual NumericTextBox TextBox2
		{
			[DebuggerNonUserCode]
			get
			{
				return this._TextBox2;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				this._TextBox2 = value;
			}
		}

		internal virtual Button btnClear
		{
			[DebuggerNonUserCode]
			get
			{
				return this._btnClear;
			}
			[DebuggerNonUserCode, MethodImpl(MethodImplOptions.Synchronized)]
			set
			{
				EventHandler value2 = new EventHandler(this.Button_Click);
				if (!((this._btnClear == null) ? true : false))
				{
					this._btnClear.Click -= value2;
				}
				this._btnClear = value;
				if (!((this._btnClear == null) ? true : false))
				{
					this._btnClear.Click += value2;
				}
			}
		}

		/// <summary>
		/// The Name strings set here ("btnClose", "btnClear", "btnFilter") are what Button_Click
		/// compares against, so renaming a button changes what it does. Assigning the buttons
		/// through their properties is also what wires up their Click events.
		/// </summary>
		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			checked
			{
				ResourceManager resourceManager = new ResourceManager(typeof(frmFilterNumeric));
				this.Panel1 = new Panel();
				this.btnClear = new Button();
				this.TextBox2 = new NumericTextBox();
				this.TextBox1 = new NumericTextBox();
				this.ComboBox2 = new ComboBox();
				this.ComboBox1 = new ComboBox();
				this.Label3 = new Label();
				this.Label2 = new Label();
				this.Label1 = new Label();
				this.btnFilter = new Button();
				this.btnClose = new Button();
				this.Panel1.SuspendLayout();
				base.SuspendLayout();
				this.Panel1.BorderStyle = BorderStyle.Fixed3D;
				Control.ControlCollection controls = this.Panel1.Controls;
				Control[] value = new Control[]
				{
					this.btnClear,
					this.TextBox2,
					this.TextBox1,
					this.ComboBox2,
					this.ComboBox1,
					this.Label3,
					this.Label2,
					this.Label1,
					this.btnFilter,
					this.btnClose
				};
				controls.AddRange(value);
				this.Panel1.Dock = DockStyle.Fill;
				this.Panel1.Name = "Panel1";
				this.Panel1.Size = new Size(210, 123);
				this.Panel1.TabIndex = 0;
				this.btnClear.BackColor = SystemColors.Window;
				this.btnClear.DialogResult = DialogResult.None;
				this.btnClear.Image = null;
				this.btnClear.Location = new Point(74, 90);
				this.btnClear.Name = "btnClear";
				this.btnClear.Size = new Size(60, 25);
				this.btnClear.TabIndex = 6;
				this.btnClear.Text = "Clear";
				this.TextBox2.DecimalLength = 0;
				this.TextBox2.DefaultValue = 0.0;
				this.TextBox2.DelimiterChar = ".";
				this.TextBox2.ErrMessageVisible = true;
				this.TextBox2.IntegerOnly = false;
				this.TextBox2.Location = new Point(104, 58);
				this.TextBox2.MaxValue = 0.0;
				this.TextBox2.MinValue = 0.0;
				this.TextBox2.Name = "TextBox2";
				this.TextBox2.notEmptyOnly = false;
				this.TextBox2.PositiveOnly = false;
				this.TextBox2.ProblemColor = Color.Empty;
				this.TextBox2.Size = new Size(93, 20);
				this.TextBox2.TabIndex = 3;
				this.TextBox2.Text = "";
				this.TextBox1.DecimalLength = 0;
				this.TextBox1.DefaultValue = 0.0;
				this.TextBox1.DelimiterChar = ".";
				this.TextBox1.ErrMessageVisible = true;
				this.TextBox1.IntegerOnly = false;
				this.TextBox1.Location = new Point(104, 8);
				this.TextBox1.MaxValue = 0.0;
				this.TextBox1.MinValue = 0.0;
				this.TextBox1.Name = "TextBox1";
				this.TextBox1.notEmptyOnly = false;
				this.TextBox1.PositiveOnly = false;
				this.TextBox1.ProblemColor = Color.Empty;
				this.TextBox1.Size = new Size(93, 20);
				this.TextBox1.TabIndex = 1;
				this.TextBox1.Text = "";
				this.ComboBox2.Location = new Point(48, 58);
				this.ComboBox2.Name = "ComboBox2";
				this.ComboBox2.Size = new Size(45, 21);
				this.ComboBox2.TabIndex = 2;
				this.ComboBox1.Location = new Point(48, 8);
				this.ComboBox1.Name = "ComboBox1";
				this.ComboBox1.Size = new Size(45, 21);
				this.ComboBox1.TabIndex = 0;
				this.Label3.Location = new Point(8, 60);
				this.Label3.Name = "Label3";
				this.Label3.Size = new Size(40, 16);
				this.Label3.TabIndex = 2;
				this.Label3.Text = "Value";
				this.Label2.Font = new Font("Microsoft Sans Serif", 9f, FontStyle.Bold, GraphicsUnit.Point, 0);
				this.Label2.Location = new Point(8, 35);
				this.Label2.Name = "Label2";
				this.Label2.Size = new Size(40, 16);
				this.Label2.TabIndex = 1;
				this.Label2.Text = "AND";
				this.Label1.Location = new Point(8, 10);
				this.Label1.Name = "Label1";
				this.Label1.Size = new Size(40, 16);
				this.Label1.TabIndex = 0;
				this.Label1.Text = "Value";
				this.btnFilter.BackColor = SystemColors.Window;
				this.btnFilter.DialogResult = DialogResult.None;
				this.btnFilter.Image = null;
				this.btnFilter.Location = new Point(6, 90);
				this.btnFilter.Name = "btnFilter";
				this.btnFilter.Size = new Size(60, 25);
				this.btnFilter.TabIndex = 4;
				this.btnFilter.Text = "Set Filter";
				this.btnClose.BackColor = SystemColors.Window;
				this.btnClose.DialogResult = DialogResult.None;
				this.btnClose.Image = null;
				this.btnClose.Location = new Point(142, 90);
				this.btnClose.Name = "btnClose";
				this.btnClose.Size = new Size(60, 25);
				this.btnClose.TabIndex = 5;
				this.btnClose.Text = "Cancel";
				this.AutoScaleBaseSize = new Size(5, 13);
				this.ClientSize = new Size(210, 123);
				base.Controls.AddRange(new Control[]
				{
					this.Panel1
				});
				base.FormBorderStyle = FormBorderStyle.FixedDialog;
				this.Icon = (Icon)resourceManager.GetObject("$this.Icon");
				base.MaximizeBox = false;
				base.Name = "frmFilterNumeric";
				base.StartPosition = FormStartPosition.CenterScreen;
				this.Panel1.ResumeLayout(false);
				base.ResumeLayout(false);
			}
		}

		private void frmFilterNumeric_Load(object sender, EventArgs e)
		{
			this.ComboBox1.Items.Add("=");
			this.ComboBox1.Items.Add("<");
			this.ComboBox1.Items.Add("<=");
			this.ComboBox1.Items.Add(">");
			this.ComboBox1.Items.Add(">=");
			this.ComboBox1.Items.Add("<>");
			this.ComboBox2.Items.Add("=");
			this.ComboBox2.Items.Add("<");
			this.ComboBox2.Items.Add("<=");
			this.ComboBox2.Items.Add(">");
			this.ComboBox2.Items.Add(">=");
			this.ComboBox2.Items.Add("<>");
			checked
			{
				// An empty Xpresn leaves every control blank.
				if (Operators.CompareString(this.Xpresn, "", false) != 0)
				{
					string text;
					if (Strings.InStr(this.Xpresn, "^and^", CompareMethod.Binary) > 0)
					{
						// Mid is 1-based. For ">=^|^10^and^<^|^20", "^and^" is found at 8, so the
						// first pair is Mid(1, 7) = ">=^|^10".
						text = Strings.Mid(this.Xpresn, 1, Strings.InStr(this.Xpresn, "^and^", CompareMethod.Binary) - 1);
					}
					else
					{
						text = this.Xpresn;
					}
					// With "^|^" found at 3, the operator is Mid(text, 1, 2) = ">=" and the value
					// starts 3 characters after the separator, giving "10".
					this.ComboBox1.Text = Strings.Mid(text, 1, Strings.InStr(text, "^|^", CompareMethod.Binary) - 1);
					this.TextBox1.Text = Strings.Mid(text, Strings.InStr(text, "^|^", CompareMethod.Binary) + 3);
					if (Strings.InStr(this.Xpresn, "^and^", CompareMethod.Binary) > 0)
					{
						// Skips the 5 characters of "^and^": from position 13 the second pair is
						// "<^|^20", which splits into "<" and "20".
						text = Strings.Mid(this.Xpresn, Strings.InStr(this.Xpresn, "^and^", CompareMethod.Binary) + 5);
						this.ComboBox2.Text = Strings.Mid(text, 1, Strings.InStr(text, "^|^", CompareMethod.Binary) - 1);
						this.TextBox2.Text = Strings.Mid(text, Strings.InStr(text, "^|^", CompareMethod.Binary) + 3);
					}
				}
			}
		}

		[DebuggerStepThrough]
		private void Button_Click(object sender, EventArgs e)
		{
			checked
			{
				try
				{
					// Only the three buttons are wired to this handler, so sender is always one of
					// them.
					Button button = (Button)sender;
					string name = button.Name;
					if (Operators.CompareString(name, "btnClose", false) == 0)
					{
						base.Close();
					}
					else if (Operators.CompareString(name, "btnClear", false) == 0)
					{
						// Clear only empties the controls; Xpresn keeps its old value until Set
						// Filter is pressed.
						this.ComboBox1.Text = "";
						this.TextBox1.Text = "";
						this.ComboBox2.Text = "";
						this.TextBox2.Text = "";
					}
					else if (Operators.CompareString(name, "btnFilter", false) == 0)
					{
						this.Xpresn = "";
						// A condition counts only when both its operator and its value are
						// non-empty. If the first pair is incomplete, Xpresn stays empty even when
						// the second pair is filled.
						if (Conversions.ToBoolean(((Operators.CompareString(this.ComboBox1.Text, "", false) == 0) || Operators.CompareString(this.TextBox1.Text, "", false) == 0) ? false : true))
						{
							this.Xpresn = this.ComboBox1.Text + "^|^" + this.TextBox1.Text;
							// A half-filled second pair is silently dropped.
							if (Conversions.ToBoolean(((Operators.CompareString(this.ComboBox2.Text, "", false) == 0) || Operators.CompareString(this.TextBox2.Text, "", false) == 0) ? false : true))
							{
								// For example, "=", "5", ">" and "2" give "=^|^5^and^>^|^2".
								this.Xpresn = this.Xpresn + "^and^" + this.ComboBox2.Text + "^|^" + this.TextBox2.Text;
							}
						}
						// The form closes whether or not a filter was built; Cancel closes too but
						// leaves the incoming Xpresn unchanged.
						base.Close();
					}
				}
				catch (Exception ex)
				{
					// Any exception is recorded in ProjectData and cleared again, so it never
					// reaches the caller.
					ProjectData.SetProjectError(ex);
					Exception ex2 = ex;
					ProjectData.ClearProjectError();
				}
			}
		}
	}
}
