namespace XMLConverter
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.OleDb;
    using System.Drawing;
    using System.IO;
    using System.Linq;
    using System.Text;
    using System.Windows.Forms;
    using System.Xml;

    // The XML, DTD and TransX generators, written after the console's ExportXmlToFile (data set ->
    // WriteXml with the mapping and writing method -> tags renamed from the XMLtags settings) and
    // BuildTableDtd. WritMeth 1..5 = NS, WS, DG, WD, TX and MappMeth 1..4 = E, A, R, H follow the
    // order of the console's Select Case lists; 1 is the default of both.
    public partial class frmMain
    {
        /// <summary>Create TransX Schema: the XML in TransX form (table, lookup-key, columns, dataset)
        /// under the "TransX tags Schema" tag settings; the user's tags and writing method come back after.</summary>
        private void ToolStripMenuItem19_Click(object sender, EventArgs e)
        {
            string[] saved = { GlobModl.tag1Database, GlobModl.tag2Database, GlobModl.tagEndDatabase, GlobModl.tag1Table, GlobModl.tag2Table, GlobModl.tagEndTable, GlobModl.tag1Record, GlobModl.tag2Record, GlobModl.tagEndRecord, GlobModl.tag1Field, GlobModl.tag2Field, GlobModl.tag3Field, GlobModl.tag4Field, GlobModl.tagEndField };
            int writMeth = GlobModl.WritMeth, mappMeth = GlobModl.MappMeth;
            try
            {
                ApplyTagsSchema(Interaction.GetSetting("XMLConverter", "XMLtagsSchemas", "TransX tags Schema", ""));
                GlobModl.WritMeth = 5;
                GlobModl.MappMeth = 1;
                this.CreateXmlItem_Click(sender, e);
            }
            finally
            {
                GlobModl.tag1Database = saved[0]; GlobModl.tag2Database = saved[1]; GlobModl.tagEndDatabase = saved[2]; GlobModl.tag1Table = saved[3]; GlobModl.tag2Table = saved[4]; GlobModl.tagEndTable = saved[5]; GlobModl.tag1Record = saved[6]; GlobModl.tag2Record = saved[7]; GlobModl.tagEndRecord = saved[8]; GlobModl.tag1Field = saved[9]; GlobModl.tag2Field = saved[10]; GlobModl.tag3Field = saved[11]; GlobModl.tag4Field = saved[12]; GlobModl.tagEndField = saved[13];
                GlobModl.WritMeth = writMeth;
                GlobModl.MappMeth = mappMeth;
            }
        }

        /// <summary>Sets the tag templates from an XMLtagsSchemas value: ten parts separated by Chr(1)..Chr(10)
        /// (database, table, record: first and second part; field: four parts). A close tag is the first word
        /// of an attribute form ("table name=" gives "table"), else the first part plus "|second part|".</summary>
        internal static void ApplyTagsSchema(string schema)
        {
            string[] p = schema.Split(Enumerable.Range(1, 10).Select(i => (char)i).ToArray());
            if (p.Length < 10) return;
            Func<string, string, string> end = (p1, p2) => Strings.Right(Strings.Trim(p1), 1) == "=" ? Strings.Split(Strings.Trim(p1), " ")[0] : (p2 == "" ? p1 : p1 + "|" + p2 + "|");
            GlobModl.tag1Database = p[0]; GlobModl.tag2Database = p[1]; GlobModl.tagEndDatabase = end(p[0], p[1]);
            GlobModl.tag1Table = p[2]; GlobModl.tag2Table = p[3]; GlobModl.tagEndTable = end(p[2], p[3]);
            GlobModl.tag1Record = p[4]; GlobModl.tag2Record = p[5]; GlobModl.tagEndRecord = end(p[4], p[5]);
            GlobModl.tag1Field = p[6]; GlobModl.tag2Field = p[7]; GlobModl.tag3Field = p[8]; GlobModl.tag4Field = p[9]; GlobModl.tagEndField = end(p[6], p[7]);
        }

        private void CreateXml()
        {
            try
            {
                DataTable[] tables = this.OutputTables();
                if (tables == null) return;
                this.ShowBar(10, "Create XML");
                string xml;
                if (GlobModl.XSD)
                {
                    xml = this.XsdMappedXml(tables[0]);
                    if (xml == null) { this.ShowBar(-1); return; }
                }
                else
                {
                    xml = this.BuildXml(tables, GlobModl.WritMeth);
                }
                this.ShowBar(70, "Create XML");
                // DecodeUTF8 reads UTF-8 bytes held one per character, as the console's file read gives them.
                if (!GlobModl.UTF8) xml = this.DecodeUTF8(Encoding.GetEncoding(28591).GetString(Encoding.UTF8.GetBytes(xml)));
                this.ShowOutput(xml, "xml");
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                this.ShowBar(-1);
                MessageBox.Show(exception1.Message, "Error");
                ProjectData.ClearProjectError();
            }
        }

        private void CreateDtd()
        {
            this.CreateDtdFor("");
        }

        /// <summary>The DTD of the XML that Create XML makes with the same tags and mapping method; tableName ""
        /// means the open table, or the checked ones in multi-table mode.</summary>
        private void CreateDtdFor(string tableName)
        {
            try
            {
                DataTable[] tables = tableName == "" ? this.OutputTables() : new[] { this.dsSource.Tables[tableName] };
                if (tables == null) return;
                this.ShowBar(10, "Create DTD");
                this.ShowOutput(DtdOf(this.BuildXml(tables, GlobModl.WritMeth == 5 ? 5 : 1)), "dtd");
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                this.ShowBar(-1);
                MessageBox.Show(exception1.Message, "Error");
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>The check before an output (Create XML, DTD, XSD): a data source must be open and, in
        /// multi-table mode, some table checked (CollectCheckedTables) with a grid shown. Gives the number of
        /// tables (1 outside multi-table mode), or -1 after the message that tells why not.</summary>
        private int OutputTableCount()
        {
            try
            {
                // Reading TopNode.Text throws on an empty tree. This is the only check that a data
                // source is open.
                string text1 = this.tvwData.TopNode.Text;
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                MessageBox.Show("Please open some Data Source first!", "XML Converter", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                ProjectData.ClearProjectError();
                return -1;
            }
            if (!GlobModl.MultipleTables)
            {
                return 1;
            }
            int num = this.CollectCheckedTables();
            // Multi-table mode needs at least one checked table and a visible grid.
            if ((num == 0) | !(this.DataGrid1.Visible || this.DataGridView1.Visible))
            {
                MessageBox.Show("Please check some table(s) in left pane!", "XML Converter", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return -1;
            }
            return num;
        }

        /// <summary>The tables an output is made of: the checked ones in multi-table mode, every table of a JSON
        /// file's data (JSON2XML opens no one table), else the grid's table (else the open one); null when
        /// OutputTableCount refused. CreateXsdSchema differs: it reads the checked tables after its bar shows,
        /// and without a grid table it fails with an error.</summary>
        private DataTable[] OutputTables()
        {
            int num = this.OutputTableCount();
            if (num < 0) return null;
            if (GlobModl.MultipleTables) return this.CheckedTables(num);
            if (GlobModl.fType == 8) return this.dsSource.Tables.Cast<DataTable>().ToArray();
            return new[] { this.DataGridView1_DataTable() ?? this.dsSource.Tables[GlobModl.tableName] };
        }

        /// <summary>A table name as the XML has it: Excel's $ and ' dropped ("Sheet1$" gives "Sheet1").</summary>
        private static string XmlTableName(string tableName)
        {
            return Strings.Replace(Strings.Replace(tableName, "$", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary), "'", "", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
        }

        /// <summary>The first num tables CollectCheckedTables put in selectedTables; one the grid has not loaded
        /// is read by FillTable, as a click on it would.</summary>
        private DataTable[] CheckedTables(int num)
        {
            DataSet shown = this.dsSource;
            string name = GlobModl.tableName;
            var tables = new List<DataTable>();
            try
            {
                foreach (string n in this.selectedTables.Take(num))
                {
                    GlobModl.tableName = n;
                    if (shown == null || !shown.Tables.Contains(n)) this.FillTable();
                    tables.Add(shown != null && shown.Tables.Contains(n) ? shown.Tables[n] : this.dsSource.Tables[n]);
                }
            }
            finally
            {
                this.dsSource = shown;
                GlobModl.tableName = name;
            }
            return tables.ToArray();
        }

        private void ShowBar(int percent, string status = "")
        {
            this.prgrBar.Visible = this.lblPrg.Visible = percent >= 0;
            if (percent >= 0) this.ShowProgress(percent, status);
            this.Refresh();
        }

        /// <summary>Shows an output in the XML view: the editor font, the source's name and a tab of kind ext.</summary>
        private void ShowInView(string text, string ext)
        {
            this.XMLVw.rchTextBox.Font = new Font(GlobModl.EditFont, Conversions.ToInteger(GlobModl.EditSize), this.XMLVw.XMLTrVw.FontValue(GlobModl.EditStyle));
            this.XMLVw.Visible = true;
            this.XMLVw.XMLfileName = this.strFname;
            this.XMLVw.PopulateTabs(text, 0, ext);
        }

        /// <summary>Shows an output in the XML view and ends the bar (CreateXsdSchema ends its own, with a 90% step).</summary>
        private void ShowOutput(string text, string ext)
        {
            this.ShowInView(text, ext);
            this.ShowBar(100, "Done");
            this.ShowBar(-1);
        }

        /// <summary>The XML document for tables with the given writing method, the options and tag settings.</summary>
        private string BuildXml(DataTable[] tables, int writMeth)
        {
            var sb = new StringBuilder();
            bool root = !(GlobModl.RidDBtags && tables.Length == 1);
            for (int i = 0; i < tables.Length; i++)
            {
                DataTable src = tables[i];
                this.sourceTableName = XmlTableName(src.TableName);
                var ds = new DataSet();
                DataTable t = src.Clone();
                ds.Tables.Add(t);
                if (GlobModl.EmptyTags)
                {
                    // As the console does, the columns become text so that a null can be written as an empty tag.
                    foreach (DataColumn c in t.Columns) c.DataType = typeof(string);
                    foreach (DataRow r in src.Rows) t.Rows.Add(r.ItemArray.Select(v => (object)Convert.ToString(v)).ToArray());
                }
                else
                {
                    foreach (DataRow r in src.Rows) t.ImportRow(r);
                }
                // Columns hidden in the grid (DataGridView1_DataTable) stay hidden.
                foreach (DataColumn c in t.Columns.Cast<DataColumn>().Where(c => c.ColumnMapping != MappingType.Hidden))
                {
                    switch (GlobModl.MappMeth)
                    {
                        case 1: c.ColumnMapping = MappingType.Element; break;
                        case 2: c.ColumnMapping = MappingType.Attribute; break;
                        case 3: c.ColumnMapping = MappingType.SimpleContent; break;
                        case 4: c.ColumnMapping = MappingType.Hidden; break;
                    }
                }
                ds.AcceptChanges();
                var sw = new StringWriter();
                ds.WriteXml(sw, writMeth == 3 ? XmlWriteMode.DiffGram : XmlWriteMode.IgnoreSchema);
                sb.Append("<" + this.BuildStartTag(2, i + 1) + ">\n");
                if (writMeth == 5) sb.Append(TransXColumns(src) + "<dataset>\n");
                DataTable scenario = GlobModl.Scenario && GlobModl.MappMeth == 1 && writMeth != 3 ? ScenarioRows(src) : null;
                string rows = scenario != null ? this.ScenarioRecords(t, scenario) : writMeth == 3 ? NoDecl(sw.ToString()) + "\n" : this.RenameRows(sw.ToString(), src);
                // As in the console, the encoded table name becomes the one without $ and ' wherever it occurs.
                sb.Append(Strings.Replace(rows, XmlConvert.EncodeName(src.TableName), XmlConvert.EncodeName(this.sourceTableName)));
                if (writMeth == 5) sb.Append("</dataset>\n");
                sb.Append("</" + this.BuildEndTag(2, i + 1) + ">\n");
            }
            string body = sb.ToString();
            if (root) body = "<" + this.BuildStartTag(1) + ">\n" + body + "</" + this.BuildEndTag(1) + ">\n";
            // XmlConvert writes a space as _x0020_ and a question mark as _x003F_ (as in the console).
            body = Strings.Replace(Strings.Replace(body, "_x0020_", "_"), "_x003F_", "");
            // A date whose time part is midnight is cut down to the date.
            body = Strings.Replace(Strings.Replace(body, " 12:00:00 AM<", "<"), " 12:00:00 AM\"", "\"");
            string decl = "<?xml version=\"1.0\" encoding=\"UTF-8\" ?>\n";
            if (GlobModl.allowXSL && writMeth <= 2 && GlobModl.MappMeth <= 2 && this.targetExt == "xml")
            {
                // The stylesheet goes to TempDir (removed at exit) and is referenced by its file name from the
                // XML, which the view keeps beside it (TempDir + "Temp.xml").
                string xslPath = GlobModl.TempDir + "Temp.xsl";
                File.WriteAllText(xslPath, this.BuildXsl(tables, root, writMeth));
                decl += "<?xml-stylesheet type=\"text/xsl\" href=\"" + Strings.Mid(xslPath, Math.Max(Strings.InStrRev(xslPath, "\\"), Strings.InStrRev(xslPath, "/")) + 1) + "\"?>\n";
            }
            if (writMeth == 2)
            {
                // WS: the assembled tags are read back and written again with an inline schema that fits them.
                var back = new DataSet();
                back.ReadXml(new StringReader(body));
                var sw = new StringWriter();
                back.WriteXml(sw, XmlWriteMode.WriteSchema);
                return decl + NoDecl(sw.ToString());
            }
            if (writMeth == 4)
            {
                var doc = new XmlDocument();
                doc.LoadXml(body);
                return decl + "<!DOCTYPE " + doc.DocumentElement.Name + " [\n" + DtdOf(doc) + "]>\n" + body;
            }
            return decl + body;
        }

        /// <summary>Renames the rows and columns that WriteXml wrote (IgnoreSchema) to the record and field tags.</summary>
        private string RenameRows(string written, DataTable src)
        {
            var doc = new XmlDocument();
            doc.LoadXml(written);
            var sb = new StringBuilder();
            int rowNo = 0;
            foreach (XmlElement row in doc.DocumentElement.ChildNodes.OfType<XmlElement>())
            {
                rowNo++;
                // Namespaced attributes (xsi:nil of a null simple content) are WriteXml's own, not columns.
                var atts = row.Attributes.Cast<XmlAttribute>().Where(a => a.NamespaceURI == "").ToList();
                bool attr = atts.Count > 0;
                string rowTag = this.BuildStartTag(3, rowNo);
                // With attribute mapping the record and column tags are flattened into names (as in the console).
                sb.Append("  <" + (attr ? Flat(rowTag) : rowTag));
                foreach (XmlAttribute a in atts)
                {
                    DataColumn c = this.FieldOf(src, a.LocalName);
                    sb.Append(" " + Flat(this.BuildStartTag(4, c.Ordinal + 1, c.DataType.ToString())) + "=\"" + Esc(a.Value, true) + "\"");
                }
                var cols = row.ChildNodes.OfType<XmlElement>().ToList();
                if (cols.Count == 0 && row.InnerText == "")
                {
                    sb.Append(" />\n");
                    continue;
                }
                if (cols.Count == 0)
                {
                    sb.Append(">" + Esc(row.InnerText, false) + "</" + this.BuildEndTag(3, rowNo) + ">\n");
                    continue;
                }
                sb.Append(">\n");
                foreach (XmlElement col in cols)
                {
                    DataColumn c = this.FieldOf(src, col.LocalName);
                    string tag = this.BuildStartTag(4, c.Ordinal + 1, c.DataType.ToString());
                    sb.Append("    <" + tag + (col.InnerText == "" ? " />\n" : ">" + Esc(col.InnerText, false) + "</" + this.BuildEndTag(4, c.Ordinal + 1) + ">\n"));
                }
                sb.Append("  </" + this.BuildEndTag(3, rowNo) + ">\n");
            }
            return sb.ToString();
        }

        // The count of tables CollectCheckedTables sizes selectedTables by: the file's tables (Load_Data) or
        // the database's tables and views (OpenDatabase).
        private int sourceTableCount => GlobModl.fType < 5 ? this.intSheets : this.objectCount;

        private int LevelOf(string level)
        {
            return Math.Max(1, (int)Conversion.Val(level));
        }

        /// <summary>The table's scenario (the console's ScnrSets, here in the program's TableSet.accdb), or
        /// null when it has none.</summary>
        private static DataTable ScenarioRows(DataTable src)
        {
            DataTable rows = TableSetRows("Select * from ScnrSets where fileName=? and tableName=? order by ColIdx", Strings.Replace(src.TableName, "'", "\""));
            return rows.Rows.Count > 0 ? rows : null;
        }

        /// <summary>The rows a query of the program's TableSet.accdb gives for the open file and a table name
        /// (its two ? markers, in that order); an empty table when the query fails (no file, no such table).</summary>
        private static DataTable TableSetRows(string select, string tableName)
        {
            try
            {
                using (var con = new OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + GlobModl.AppPath + "TableSet.accdb"))
                {
                    var cmd = new OleDbCommand(select, con);
                    cmd.Parameters.AddWithValue("fileName", GlobModl.strPath ?? "");
                    cmd.Parameters.AddWithValue("tableName", tableName);
                    var set = new DataSet();
                    new OleDbDataAdapter { SelectCommand = cmd }.Fill(set);
                    return set.Tables[0];
                }
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                ProjectData.ClearProjectError();
                return new DataTable();
            }
        }

        /// <summary>Records nested by the scenario, as the console does: a column whose level rises opens its
        /// rows tag and sub tag, one whose level falls closes the deeper ones, and a new sub tag at the same
        /// level replaces the open one. Columns are renamed to TagName, with Prefix and Suffix around the value;
        /// a sub tag whose columns are all empty in a record is left out (HasSubTagData).</summary>
        private string ScenarioRecords(DataTable t, DataTable scenario)
        {
            var sb = new StringBuilder();
            Func<string, string> enc = n => XmlConvert.EncodeName(Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(Strings.Replace(n, "$", ""), "'", ""), "&", " AND "), "#", "No"), "@", " at "));
            int rowNo = 0;
            foreach (DataRow r in t.Rows)
            {
                rowNo++;
                sb.Append("  <" + this.BuildStartTag(3, rowNo) + ">\n");
                // Open groups: sub tag, rows tag ("" for none), and whether the group is written.
                var open = new List<Tuple<string, string, bool>>();
                Action close = () =>
                {
                    var g = open[open.Count - 1];
                    open.RemoveAt(open.Count - 1);
                    string pad = new string(' ', open.Count * 2 + 4);
                    if (g.Item3) sb.Append(pad + "</" + g.Item1 + ">\n" + (g.Item2 != "" ? pad + "</" + g.Item2 + ">\n" : ""));
                };
                int col = 0;
                foreach (DataRow s in scenario.Rows)
                {
                    col++;
                    int lvl = LevelOf(s["Lvl"].ToString());
                    string sub = s["SubTagName"].ToString() == "" ? "SubTag" + lvl : enc(s["SubTagName"].ToString());
                    string rows = Conversions.ToBoolean(s["RowFlag"]) ? enc(Strings.Replace(s["RowsTagName"].ToString(), " ", "_")) : "";
                    while (open.Count + 1 > lvl || (lvl > 1 && open.Count + 1 == lvl && open[open.Count - 1].Item1 != sub)) close();
                    while (open.Count + 1 < lvl)
                    {
                        string name = open.Count + 2 == lvl ? sub : "SubTag" + (open.Count + 2);
                        bool written = (open.Count == 0 || open[open.Count - 1].Item3) && this.HasSubTagData(scenario.Rows, name, r);
                        string pad = new string(' ', open.Count * 2 + 4);
                        if (written) sb.Append((open.Count + 2 == lvl && rows != "" ? pad + "<" + rows + ">\n" : "") + pad + "<" + name + ">\n");
                        open.Add(Tuple.Create(name, open.Count + 2 == lvl ? rows : "", written));
                    }
                    if ((open.Count > 0 && !open[open.Count - 1].Item3) || !t.Columns.Contains(s["ColumnName"].ToString())) continue;
                    this.sourceColName = s["TagName"].ToString();
                    string v = Convert.ToString(r[s["ColumnName"].ToString()]);
                    string tag = this.BuildStartTag(4, col, s["ColDataType"].ToString());
                    sb.Append(new string(' ', open.Count * 2 + 4) + "<" + tag + (v == "" ? " />\n" : ">" + Esc(s["Prefix"] + v + s["Suffix"], false) + "</" + this.BuildEndTag(4, col) + ">\n"));
                }
                while (open.Count > 0) close();
                sb.Append("  </" + this.BuildEndTag(3, rowNo) + ">\n");
            }
            return sb.ToString();
        }

        /// <summary>The source column a written name stands for; sourceColName is set for the tag builders.</summary>
        private DataColumn FieldOf(DataTable src, string writtenName)
        {
            this.sourceColName = XmlConvert.DecodeName(writtenName);
            return src.Columns[XmlConvert.DecodeName(writtenName)];
        }

        private static string NoDecl(string xml)
        {
            return System.Text.RegularExpressions.Regex.Replace(xml, @"^\s*<\?xml[^>]*\?>\s*", "");
        }

        private static string Flat(string tag)
        {
            return Strings.Replace(Strings.Replace(Strings.Replace(tag, "\"", ""), " ", "_"), "=", "_");
        }

        /// <summary>Escapes a value; EncodeLow also writes line feeds, "/", "-", "'" and '"' as references.</summary>
        private static string Esc(string v, bool attr)
        {
            v = v.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;");
            if (attr) v = v.Replace("\"", "&quot;");
            if (GlobModl.EncodeLow) v = v.Replace("\n", "&#10;").Replace("/", "&#47;").Replace("-", "&#45;").Replace("'", "&apos;").Replace("\"", "&quot;");
            return v;
        }

        /// <summary>A DTD that the given XML document validates against: per element its children (a sequence
        /// when every instance keeps one order, else a repeated choice), text, and attributes.</summary>
        internal static string DtdOf(string xml)
        {
            var doc = new XmlDocument();
            doc.LoadXml(xml);
            return DtdOf(doc);
        }

        internal static string DtdOf(XmlDocument doc)
        {
            var order = new List<string>();
            var kids = new Dictionary<string, List<string>>();
            var seq = new Dictionary<string, bool>();
            var text = new HashSet<string>();
            var atts = new Dictionary<string, List<string>>();
            Action<XmlElement> walk = null;
            walk = el =>
            {
                string n = el.Name;
                if (!kids.ContainsKey(n)) { order.Add(n); kids[n] = new List<string>(); seq[n] = true; atts[n] = new List<string>(); }
                foreach (XmlAttribute a in el.Attributes) if (!atts[n].Contains(a.Name)) atts[n].Add(a.Name);
                if (el.ChildNodes.OfType<XmlText>().Any(x => x.Value.Trim() != "")) text.Add(n);
                int last = -1;
                var seen = new HashSet<string>();
                foreach (XmlElement c in el.ChildNodes.OfType<XmlElement>())
                {
                    if (!kids[n].Contains(c.Name)) kids[n].Add(c.Name);
                    int at = kids[n].IndexOf(c.Name);
                    if (at <= last || !seen.Add(c.Name)) seq[n] = false;
                    last = at;
                    walk(c);
                }
            };
            walk(doc.DocumentElement);
            var sb = new StringBuilder();
            foreach (string n in order)
            {
                string model = kids[n].Count == 0 ? (text.Contains(n) ? "(#PCDATA)" : "EMPTY")
                    : text.Contains(n) ? "(#PCDATA | " + string.Join(" | ", kids[n]) + ")*"
                    : seq[n] ? "(" + string.Join(", ", kids[n].Select(k => k + "?")) + ")"
                    : "(" + string.Join(" | ", kids[n]) + ")*";
                sb.Append("<!ELEMENT " + n + " " + model + ">\n");
                if (atts[n].Count > 0) sb.Append("<!ATTLIST " + n + string.Concat(atts[n].Select(a => " " + a + " CDATA #IMPLIED")) + ">\n");
            }
            return sb.ToString();
        }

        /// <summary>The lookup-key and columns fragment of a TransX table (the console's BuildTableDtd): from
        /// the Sets settings when SetTransX is on and the settings hold the table, else from the source columns.</summary>
        private static string TransXColumns(DataTable src)
        {
            DataTable sets = GlobModl.SetTransX ? TableSetRows("Select * from Sets where fileName=? and tableName=?", "\"" + src.TableName + (src.TableName.EndsWith("$") ? "" : "$") + "\"") : new DataTable();
            var sb = new StringBuilder();
            if (sets.Rows.Count == 0)
            {
                sb.Append("<lookup-key/>\n<columns>\n");
                foreach (DataColumn c in src.Columns.Cast<DataColumn>().Where(c => c.ColumnMapping != MappingType.Hidden))
                    sb.Append("    <column name=\"" + c.ColumnName + "\" type=\"" + TransXType(c.DataType) + "\" />\n");
                return sb.Append("</columns>\n").ToString();
            }
            var keys = sets.Rows.Cast<DataRow>().Where(r => r["LookUpKey"].ToString() != "").ToList();
            sb.Append(keys.Count == 0 ? "<lookup-key/>\n" : "<lookup-key>\n" + string.Concat(keys.Select(r => "\t<column name=\"" + r["ColumnName"] + "\" />\n")) + "</lookup-key>\n");
            sb.Append("<columns>\n");
            foreach (DataRow r in sets.Rows)
            {
                if (r["ColumnName"].ToString() == "") continue;
                sb.Append("\t<column name=\"" + r["ColumnName"] + "\" type=\"" + r["Type"] + "\"");
                foreach (string a in new[] { "Constant", "Virtual", "Translate_" })
                    if (r[a].ToString() != "") sb.Append(" " + a.ToLower().TrimEnd('_') + "=\"" + r[a] + "\"");
                string q = r["Query"].ToString();
                sb.Append(q == "" ? " />\n" : "\n\t\t<query " + q.Replace("\"", "'").Replace("\n", "\n\t\t\t") + "\n\t\t</query>\n\t</column>\n");
            }
            return sb.Append("</columns>\n").ToString();
        }

        /// <summary>A column's TransX type as the console writes it: its type name ("System." dropped, as
        /// Mid(..., 8) does there) coded by ColumnDataType, and the console's name for that code.</summary>
        private static string TransXType(Type t)
        {
            switch (ColumnDataType(Strings.Mid(t.ToString(), 8)))
            {
                case 2: return "date";
                case 3: return "number";
                case 4: return "Null";
                case 5: return "logical";
                case 6: return "byte";
                case 7: return "guid";
                case 8: return "time";
                case 9: return "decimal";
            }
            return "string";
        }

        /// <summary>The stylesheet of the console's GenerateXslFile (no scenario): a title row and odd/even rows
        /// styled from the XSLSetup settings.</summary>
        private string BuildXsl(DataTable[] tables, bool root, int writMeth)
        {
            Func<bool, string> cell = odd => "<td vAlign=\"top\" align=\"left\" STYLE=\"font-family: " + (odd ? GlobModl.OddFont : GlobModl.EvenFont) + "; font-size: " + (odd ? GlobModl.OddSize : GlobModl.EvenSize) + "pt; background-color: " + (odd ? GlobModl.OddBClr + "; color: " + GlobModl.OddFClr : GlobModl.EvenBClr + "; color: " + GlobModl.EvenFClr) + "\">";
            Func<string, string, string, string> style = (s, b, i) => (Strings.InStr(Strings.UCase(s), "BOLD") > 0 ? b : "") + (Strings.InStr(Strings.UCase(s), "ITALIC") > 0 ? i : "");
            var sb = new StringBuilder("<xsl:stylesheet version=\"1.0\" xmlns:xsl=\"http://www.w3.org/1999/XSL/Transform\">\n<xsl:output method=\"xml\" version=\"1.0\" encoding=\"UTF-8\" indent=\"yes\"/>\n<xsl:template match=\"/\">\n<center>\n");
            sb.Append("<table  bgcolor=\"" + GlobModl.BgClr + "\" border=\"" + GlobModl.BorderW + "\" bordercolor=\"" + GlobModl.BorderClr + "\" bordercolorlight=\"" + GlobModl.BorderClrLgt + "\" bordercolordark=\"" + GlobModl.BorderClrDrk + "\" cellpadding=\"" + GlobModl.CellP + "\" cellspacing=\"" + GlobModl.CellS + "\">\n");
            for (int n = 0; n < tables.Length; n++)
            {
                this.sourceTableName = XmlTableName(tables[n].TableName);
                sb.Append("<xsl:for-each select=\"" + (writMeth == 2 ? "/NewDataSet" : "") + (root ? "/" + this.BuildEndTag(1) : "") + "/" + this.BuildEndTag(2, n + 1) + "/" + this.BuildEndTag(3) + "\">\n\t<tr>\n\t<xsl:variable name=\"RowPos\" select=\"position() mod 2\"/>\n\t<xsl:choose>\n\t\t<xsl:when test=\"position() = 1\">\n\t<tr>\n");
                var shown = tables[n].Columns.Cast<DataColumn>().Where(c => c.ColumnMapping != MappingType.Hidden).ToList();
                foreach (DataColumn c in shown)
                    sb.Append("\t\t<td vAlign=\"top\" align=\"left\" STYLE=\"font-family: " + GlobModl.TitleFont + "; font-size: " + GlobModl.TitleSize + "pt; background-color: " + GlobModl.TitleBClr + "; color: " + GlobModl.TitleFClr + "\">\n" + style(GlobModl.TitleStyle, "<B>", "<I>") + c.ColumnName + style(GlobModl.TitleStyle, "", "</I>") + style(GlobModl.TitleStyle, "</B>", "") + "\t\t</td>\n");
                sb.Append("\t</tr>\n\t</xsl:when>\n\t</xsl:choose>\n<xsl:choose>\n");
                for (int i = 1; i <= 2; i++)
                {
                    string st = i == 1 ? GlobModl.OddStyle : GlobModl.EvenStyle;
                    sb.Append("\t<xsl:when test=\"$RowPos = " + (i == 1 ? "1" : "0") + "\">\n");
                    foreach (DataColumn c in shown)
                    {
                        string path = (GlobModl.MappMeth == 2 ? "@" : "") + XmlConvert.EncodeName(c.ColumnName);
                        string value = "\t\t<xsl:value-of select=\"" + path + "\"/>\n";
                        if (GlobModl.bReplaceChrMnemCode)
                            value = "\t\t<xsl:choose>\n\t\t<xsl:when test=\"contains(" + path + ",'_x0')\">\n\t\t<xsl:call-template name=\"ReplaceChrMnemCode\">\n\t\t<xsl:with-param name=\"String\" select=\"" + path + "\"/>\n\t\t<xsl:with-param name=\"Str-1\" select=\"''\"/>\n\t\t</xsl:call-template>\n\t\t</xsl:when>\n\t\t<xsl:otherwise>\n" + value + "\t\t</xsl:otherwise>\n\t\t</xsl:choose>\n";
                        sb.Append("\t\t" + cell(i == 1) + "\n" + style(st, "", "<I>") + style(st, "<B>", "") + value + style(st, "</B>", "") + style(st, "", "</I>") + "\t\t</td>\n");
                    }
                    sb.Append("\t</xsl:when>\n");
                }
                sb.Append("</xsl:choose>\n</tr>\n</xsl:for-each>\n");
            }
            sb.Append("</table>\n</center>\n</xsl:template>\n\n");
            if (GlobModl.bReplaceChrMnemCode)
            {
                sb.Append("<xsl:template name=\"ReplaceChrMnemCode\"><xsl:param name=\"String\"/><xsl:param name=\"Str-1\"/><xsl:choose><xsl:when test=\"contains($String, '_x0')\"><xsl:choose><xsl:when test=\"starts-with($String, '_x0')\"><xsl:variable name=\"MnemCode\" select=\"substring($String, 1, 7)\"/><xsl:value-of select=\"$Str-1\"/><xsl:value-of select=\"substring-before($String, $MnemCode)\"/><xsl:choose>");
                for (int i = 1; i <= 243; i++) sb.Append("<xsl:when test=\"contains($MnemCode, '" + i.ToString().PadLeft(4, '0') + "')\">&#" + (i + 12) + ";</xsl:when>");
                sb.Append("</xsl:choose><xsl:call-template name=\"ReplaceChrMnemCode\"><xsl:with-param name=\"String\" select=\"substring-after($String, $MnemCode)\"/></xsl:call-template></xsl:when><xsl:otherwise><xsl:value-of select=\"$Str-1\"/><xsl:call-template name=\"ReplaceChrMnemCode\"><xsl:with-param name=\"String\" select=\"substring($String, 2)\"/><xsl:with-param name=\"Str-1\" select=\"substring($String,1, 1)\"/></xsl:call-template></xsl:otherwise></xsl:choose></xsl:when><xsl:otherwise><xsl:value-of select=\"$String\"/></xsl:otherwise></xsl:choose></xsl:template>");
            }
            return Strings.Replace(sb.Append("</xsl:stylesheet>").ToString(), "_x0020_", "_");
        }

        /// <summary>The XSD-mapped conversion: frmXSD gives the mapping (the data set behind the schema's sample,
        /// possibly edited in its tree); each mapped table takes every source row, a column taking the source
        /// column of its name, else the mapping's value. Null when the dialog is cancelled.</summary>
        private string XsdMappedXml(DataTable src)
        {
            var frm = new frmXSD { DatabaseXMLName = this.strFname };
            frm.ShowDialog();
            DataSet map = frm.XMLTrVw.DataSet;
            frm.Dispose();
            if (!frm.frmReturn || map == null) return null;
            DataSet ds = map.Clone();
            ds.EnforceConstraints = false;
            foreach (DataTable t in ds.Tables)
            {
                DataTable sample = map.Tables[t.TableName];
                DataRow first = sample.Rows.Count > 0 ? sample.Rows[0] : sample.NewRow();
                bool mapped = t.Columns.Cast<DataColumn>().Any(c => src.Columns.Contains(XmlConvert.DecodeName(c.ColumnName)));
                foreach (DataRow r in mapped ? src.Rows.Cast<DataRow>() : new[] { first })
                {
                    DataRow n = t.NewRow();
                    foreach (DataColumn c in t.Columns)
                    {
                        string name = XmlConvert.DecodeName(c.ColumnName);
                        object v = mapped && src.Columns.Contains(name) ? r[name] : first[c.ColumnName];
                        n[c] = Convert.ToString(v) == "" && c.DataType != typeof(string) ? DBNull.Value : v;
                    }
                    t.Rows.Add(n);
                }
            }
            var sw = new StringWriter();
            ds.WriteXml(sw, XmlWriteMode.IgnoreSchema);
            return "<?xml version=\"1.0\" encoding=\"UTF-8\" ?>\n" + NoDecl(sw.ToString());
        }
    }
    public partial class frmXSD
    {
        /// <summary>A field of the mapping opens Field Properties (frmColumns): its name, mapping type and
        /// default value go back into the mapping's data set.</summary>
        private void XMLTrVw_NodeMouseDoubleClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            var col = e.Node.Tag as DataColumn;
            if (col == null) return;
            var frm = new frmColumns();
            frm.Label1.Text = col.Table.TableName;
            frm.TextBox1.Text = col.ColumnName;
            frm.ComboBox1.Items.AddRange(new object[] { MappingType.Element, MappingType.Attribute, MappingType.SimpleContent, MappingType.Hidden });
            frm.ComboBox1.SelectedItem = col.ColumnMapping;
            frm.txbxValue.Text = col.Table.Rows.Count > 0 ? col.Table.Rows[0][col].ToString() : "";
            frm.ShowDialog();
            try
            {
                if (frm.Result)
                {
                    col.ColumnName = frm.TextBox1.Text;
                    col.ColumnMapping = (MappingType)Enum.Parse(typeof(MappingType), frm.ComboBox1.Text);
                    if (col.Table.Rows.Count == 0) col.Table.Rows.Add(col.Table.NewRow());
                    col.Table.Rows[0][col] = frm.txbxValue.Text;
                    this.XMLTrVw.DataSet = this.XMLTrVw.DataSet;
                    this.XMLTrVw.Modified = true;
                }
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                MessageBox.Show(exception1.Message, "Field Properties");
                ProjectData.ClearProjectError();
            }
            frm.Dispose();
        }
    }
}
