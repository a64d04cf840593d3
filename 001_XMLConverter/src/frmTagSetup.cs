using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    /// <summary>
    /// XML tags setup: the tag templates of GlobModl ("XMLtags" settings, saved when the program
    /// closes) and the named tag schemas ("XMLtagsSchemas"). A schema is the ten start-tag
    /// templates, each followed by the character 1 to 10 in turn. OK applies the boxes as such a
    /// schema (frmMain.ApplyTagsSchema, which also makes the closing tags).
    /// </summary>
    public class frmTagSetup : Form
    {
        private static readonly string[] names =
        {
            "tag1Database", "tag2Database", "tag1Table", "tag2Table", "tag1Record",
            "tag2Record", "tag1Field", "tag2Field", "tag3Field", "tag4Field"
        };
        private static readonly string[] labels =
        {
            "Database tag", "Database value", "Table tag", "Table value", "Record tag",
            "Record value", "Field tag", "Field value", "Field attribute 1", "Field attribute 2"
        };
        private readonly TextBox[] boxes = new TextBox[10];
        private readonly ComboBox cboSchema = new ComboBox { Width = 200 };

        public frmTagSetup()
        {
            Text = "XML tags Setup";
            var table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoScroll = true };
            table.Controls.Add(new Label { Text = "Schema", AutoSize = true, Anchor = AnchorStyles.Left | AnchorStyles.Top, Margin = new Padding(3, 6, 3, 0) });
            table.Controls.Add(cboSchema);
            for (int i = 0; i < 10; i++)
            {
                boxes[i] = new TextBox { Width = 200, Text = Conversions.ToString(typeof(GlobModl).GetField(names[i]).GetValue(null)) };
                table.Controls.Add(new Label { Text = labels[i], AutoSize = true, Anchor = AnchorStyles.Left | AnchorStyles.Top, Margin = new Padding(3, 6, 3, 0) });
                table.Controls.Add(boxes[i]);
            }
            try
            {
                string[,] schemas = Interaction.GetAllSettings("XMLConverter", "XMLtagsSchemas");
                for (int j = 0; schemas != null && j <= schemas.GetUpperBound(0); j++)
                    cboSchema.Items.Add(schemas[j, 0]);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            cboSchema.SelectedIndexChanged += cboSchema_SelectedIndexChanged;
            var save = new Button { Text = "Save as schema", Location = new Point(6, 6), Width = 110 };
            save.Click += btnSave_Click;
            Controls.Add(table);
            frmOptions.AddOkCancelBar(this, 390, btnOk_Click, save);
            ClientSize = new Size(390, 360);
            StartPosition = FormStartPosition.CenterParent;
        }

        private void cboSchema_SelectedIndexChanged(object sender, EventArgs e)
        {
            string schema = Interaction.GetSetting("XMLConverter", "XMLtagsSchemas", cboSchema.Text, "");
            for (int i = 0; i < 10; i++)
            {
                int end = Strings.InStr(schema, Conversions.ToString(Strings.Chr(i + 1)));
                boxes[i].Text = end > 0 ? Strings.Mid(schema, 1, end - 1) : "";
                schema = end > 0 ? Strings.Mid(schema, end + 1) : "";
            }
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            if (Strings.Trim(cboSchema.Text) == "")
            {
                MessageBox.Show("Please type a name for the schema.", Text);
                return;
            }
            Interaction.SaveSetting("XMLConverter", "XMLtagsSchemas", Strings.Trim(cboSchema.Text), SchemaText());
            if (!cboSchema.Items.Contains(Strings.Trim(cboSchema.Text)))
                cboSchema.Items.Add(Strings.Trim(cboSchema.Text));
        }

        /// <summary>The ten boxes as a schema: each followed by the character 1 to 10 in turn.</summary>
        private string SchemaText()
        {
            string schema = "";
            for (int i = 0; i < 10; i++)
                schema += boxes[i].Text + Conversions.ToString(Strings.Chr(i + 1));
            return schema;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            frmMain.ApplyTagsSchema(SchemaText());
            Close();
        }
    }
}
