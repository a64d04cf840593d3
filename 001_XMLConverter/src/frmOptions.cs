using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    /// <summary>
    /// Options dialog (Tools > Options, and the grid's Preferences): the "Options" and "XSLSetup"
    /// settings that frmMain's LoadSettings reads into GlobModl and frmMain_Closing saves, the
    /// grid's among them. OK writes the edited values back to the GlobModl fields of the same
    /// names, so the next conversion uses them and closing stores them, and applies the grid
    /// settings to the main form's grid. WritMeth and MappMeth count from 1 in the order of the
    /// console's -w and -m switches; the DGV* texts are member names of the grid's enumerations.
    /// </summary>
    public class frmOptions : Form
    {
        private static readonly string[,] optionFields =
        {
            { "WritMeth", "Writing method" }, { "MappMeth", "Mapping method" },
            { "Delimited", "Text files are delimited" }, { "DelimitedChr", "Delimiter character" },
            { "allowHdr", "First row holds the column names" }, { "EmptyTags", "Write empty tags" },
            { "RidDBtags", "Leave out the database tags" }, { "UTF8", "UTF-8 encoding" },
            { "EncodeLow", "Encode low characters" }, { "allowXSL", "Create an XSL style sheet" },
            { "SetTransX", "TransX" }, { "Scenario", "Scenario" }, { "XSD", "XSD" },
            { "DateTimeCellFormat", "Date/time cell format" }, { "WordWdth", "Word line width" },
            { "OfficeWord", "Use MS Office automation for Word" }, { "FastXls", "Fast Excel reading" },
            { "XlsConvertMode", "Ask the Excel conversion mode" },
            { "MultipleTables", "Several tables (after a restart)" }
        };
        private static readonly string[] xslFields =
        {
            "EditFont", "EditStyle", "EditSize", "TitleFont", "TitleFClr", "TitleBClr", "TitleStyle", "TitleSize",
            "OddFont", "OddFClr", "OddBClr", "OddStyle", "OddSize", "EvenFont", "EvenFClr", "EvenBClr", "EvenStyle",
            "EvenSize", "BgClr", "BorderClr", "BorderClrLgt", "BorderClrDrk", "BorderW", "CellP", "CellS", "bReplaceChrMnemCode"
        };
        private static readonly string[,] gridFields =
        {
            { "DGVEditMode", "Edit mode" }, { "DGVSelectionMode", "Selection mode" },
            { "DGVAutoSizeColumnsMode", "Column sizing" }, { "DGVAutoSizeRowsMode", "Row sizing" },
            { "DGVCellBorderStyle", "Cell borders" }, { "DGVRowsWrapMode", "Wrap cell text" },
            { "DGVAllowUserToResizeColumns", "Columns can be resized" }, { "DGVAllowUserToResizeRows", "Rows can be resized" },
            { "AlternateColors", "Alternate row colour" }, { "DataGridAltBackColor", "Alternate colour" },
            { "GridFont", "Grid font" }, { "GridFontStyle", "Grid font style" }, { "GridFontSize", "Grid font size" }
        };
        private static readonly Dictionary<string, Type> gridEnums = new Dictionary<string, Type>
        {
            { "DGVEditMode", typeof(DataGridViewEditMode) }, { "DGVSelectionMode", typeof(DataGridViewSelectionMode) },
            { "DGVAutoSizeColumnsMode", typeof(DataGridViewAutoSizeColumnsMode) },
            { "DGVAutoSizeRowsMode", typeof(DataGridViewAutoSizeRowsMode) }, { "DGVCellBorderStyle", typeof(DataGridViewCellBorderStyle) }
        };
        private static readonly string[][] methods =
        {
            new[] { "ns - no schema", "ws - with schema", "dg - DiffGram", "wd - with DTD" },
            new[] { "e - elements", "a - attributes", "r - simple content", "h - hidden" }
        };
        private readonly Dictionary<string, Control> editors = new Dictionary<string, Control>();

        public frmOptions()
        {
            Text = "Options";
            var tabs = new TabControl { Dock = DockStyle.Fill };
            tabs.TabPages.Add(Page("Options", optionFields));
            var xsl = new string[xslFields.Length, 2];
            for (int i = 0; i < xslFields.Length; i++)
            {
                xsl[i, 0] = xslFields[i];
                xsl[i, 1] = xslFields[i];
            }
            tabs.TabPages.Add(Page("XSL Setup", xsl));
            tabs.TabPages.Add(Page("Grid", gridFields));
            Controls.Add(tabs);
            AcceptButton = AddOkCancelBar(this, 400, btnOk_Click);
            ClientSize = new Size(400, 480);
            StartPosition = FormStartPosition.CenterParent;
        }

        /// <summary>
        /// The bar at the foot of a settings dialog of the given width: any other buttons on its
        /// left, OK (which runs onOk) and Cancel (which closes the dialog) on its right. Added after
        /// the dialog's filling control, so that the fill stops above it. Returns OK.
        /// </summary>
        internal static Button AddOkCancelBar(Form dialog, int width, EventHandler onOk, params Control[] others)
        {
            var ok = new Button { Text = "OK", Anchor = AnchorStyles.Top | AnchorStyles.Right, Location = new Point(width - 164, 6) };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Top | AnchorStyles.Right, Location = new Point(width - 83, 6) };
            ok.Click += onOk;
            cancel.Click += (s, e) => dialog.Close();
            var bar = new Panel { Dock = DockStyle.Bottom, Height = 36, Width = width };
            bar.Controls.AddRange(others);
            bar.Controls.Add(ok);
            bar.Controls.Add(cancel);
            dialog.Controls.Add(bar);
            dialog.CancelButton = cancel;
            return ok;
        }

        /// <summary>
        /// One row per field: a check box for a yes/no setting, a list for the methods and the grid
        /// modes, a colour button for the alternate colour, a number box for a number and a text
        /// box for text.
        /// </summary>
        private TabPage Page(string title, string[,] fields)
        {
            var page = new TabPage(title);
            var table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoScroll = true };
            for (int i = 0; i <= fields.GetUpperBound(0); i++)
            {
                object value = Field(fields[i, 0]).GetValue(null);
                Control editor;
                if (value is bool)
                    editor = new CheckBox { Checked = (bool)value };
                else if (fields[i, 0] == "WritMeth" || fields[i, 0] == "MappMeth")
                {
                    var cb = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 160 };
                    cb.Items.AddRange(methods[fields[i, 0] == "WritMeth" ? 0 : 1]);
                    cb.SelectedIndex = Math.Min(Math.Max((int)value - 1, 0), cb.Items.Count - 1);
                    editor = cb;
                }
                else if (gridEnums.ContainsKey(fields[i, 0]))
                {
                    var cb = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 160 };
                    cb.Items.AddRange(Enum.GetNames(gridEnums[fields[i, 0]]));
                    cb.SelectedItem = value;
                    editor = cb;
                }
                else if (fields[i, 0] == "DataGridAltBackColor")
                {
                    var btn = new Button { Width = 80, Text = "..." };
                    try
                    {
                        btn.BackColor = Color.FromArgb(Conversions.ToInteger(value));
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        btn.BackColor = Color.FromName(Conversions.ToString(value));
                        ProjectData.ClearProjectError();
                    }
                    btn.Click += (s, e) =>
                    {
                        var cd = new ColorDialog { Color = btn.BackColor };
                        if (cd.ShowDialog(this) == DialogResult.OK)
                            btn.BackColor = cd.Color;
                    };
                    editor = btn;
                }
                else if (value is int)
                    editor = new NumericUpDown { Maximum = 10000, Value = (int)value, Width = 80 };
                else
                    editor = new TextBox { Text = Conversions.ToString(value), Width = 160 };
                editors[fields[i, 0]] = editor;
                table.Controls.Add(new Label { Text = fields[i, 1], AutoSize = true, Anchor = AnchorStyles.Left | AnchorStyles.Top, Margin = new Padding(3, 6, 3, 0) });
                table.Controls.Add(editor);
            }
            page.Controls.Add(table);
            return page;
        }

        private static FieldInfo Field(string name)
        {
            return typeof(GlobModl).GetField(name, BindingFlags.Public | BindingFlags.Static);
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            foreach (KeyValuePair<string, Control> ed in editors)
            {
                FieldInfo fi = Field(ed.Key);
                if (ed.Value is CheckBox)
                    fi.SetValue(null, ((CheckBox)ed.Value).Checked);
                else if (ed.Value is ComboBox && gridEnums.ContainsKey(ed.Key))
                {
                    if (ed.Value.Text != "")
                        fi.SetValue(null, ed.Value.Text);
                }
                else if (ed.Value is ComboBox)
                    fi.SetValue(null, ((ComboBox)ed.Value).SelectedIndex + 1);
                else if (ed.Value is Button)
                    fi.SetValue(null, Conversions.ToString(ed.Value.BackColor.ToArgb()));
                else if (ed.Value is NumericUpDown)
                    fi.SetValue(null, (int)((NumericUpDown)ed.Value).Value);
                else
                    fi.SetValue(null, ed.Value.Text);
            }
            foreach (Form f in Application.OpenForms)
                if (f is frmMain)
                    ((frmMain)f).ApplyGridOptions();
            Close();
        }
    }
}
