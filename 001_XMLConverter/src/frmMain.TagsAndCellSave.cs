/*
 * Connects four buttons to Run, Export and Execute, and builds the opening and closing tag text
 * for the four nesting levels of the XML output from tag templates held in GlobModl. It also
 * rewrites high character codes in a string as numeric references, maps one-letter constraint
 * codes to names, and writes one edited grid cell back to the database behind ADODataBase. The tag
 * builders read the form fields strFname, sourceTableName and sourceColName, so these must hold
 * the current names before a tag for that level is requested. SaveCellToDatabase reads currentRow,
 * currentColumn, currentCellValue, editedRow and isTableEmpty, which must describe the cell being
 * left. On success it may rebind DataGrid1 to dsSource. ShowProgress drives the status strip
 * during the long DecodeUTF8 pass.
 */
namespace XMLConverter {
    using System;
    using System.Data;
    using System.Windows.Forms;
    using System.Xml;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    
    public partial class frmMain : System.Windows.Forms.Form {

        private void RunButton_Click(object sender, System.EventArgs e)
        {
            // Calls Run with no arguments; the button adds nothing of its own.
            Run();
        }

        private void ExportButton_Click(object sender, System.EventArgs e)
        {
            // Passes 1 to Export, where ExportDefaultButton_Click passes 0; that flag is the only
            // difference between the two export buttons.
            Export(1);
        }

        private void ExecuteButton_Click(object sender, System.EventArgs e)
        {
            Execute();
        }

        private void ExportDefaultButton_Click(object sender, System.EventArgs e)
        {
            Export(0);
        }

        /// <summary>
        /// Updates the progress bar, its percent label and the status text, then repaints each
        /// control at once so the change shows even while a long loop keeps the UI thread busy.
        /// percent must lie within prgrBar's Minimum and Maximum, or the Value setter throws
        /// ArgumentOutOfRangeException. An omitted status clears the status label.
        /// </summary>
        private void ShowProgress(int percent, string status = "")
        {
            prgrBar.Value = percent;
            // A zero percent blanks the label instead of showing "0%"; 45 shows "45%".
            lblPrg.Text = Conversions.ToString(Interaction.IIf(percent == 0, "", Conversions.ToString(percent) + "%"));
            lblPrg.Refresh();
            lblStatus.Text = status;
            StatusStrip1.Refresh();
            prgrBar.Refresh();
        }

        /// <summary>
        /// Returns the trimmed opening-tag text for a level: 1 uses the database templates, 2
        /// table, 3 record and 4 field. Each level has a first part, kept as the tag text, and a
        /// second part that only selects the inserted value. number is used only when the second
        /// part asks for a number, and dataType only for level 4. Any other level leaves both parts
        /// empty and returns "".
        /// </summary>
        private string BuildStartTag(int level, int number = 0, string dataType = "")
        {
            string functionReturnValue = null;
            string S = default, p = "", d = "", i = "";
            switch (level)
            {
                case 1:
                    {
                        p = Strings.Trim(GlobModl.tag1Database);
                        d = Strings.Trim(GlobModl.tag2Database);
                        break;
                    }

                case 2:
                    {
                        p = Strings.Trim(GlobModl.tag1Table);
                        d = Strings.Trim(GlobModl.tag2Table);
                        break;
                    }

                case 3:
                    {
                        p = Strings.Trim(GlobModl.tag1Record);
                        d = Strings.Trim(GlobModl.tag2Record);
                        break;
                    }

                case 4:
                    {
                        p = Strings.Trim(GlobModl.tag1Field);
                        d = Strings.Trim(GlobModl.tag2Field);
                        break;
                    }
            }

            // The second part only picks which value is inserted, by the keyword it contains; it
            // is not copied into the tag. Level 1 always uses strFname. With no keyword S stays null,
            // so nothing is appended, or "" after "=".
            if (Operators.CompareString(d, "", false) != 0)
            {
                switch (level)
                {
                    case 1:
                        {
                            // Names are first decoded from XML-name form, then every "&" becomes
                            // "And". For example, a strFname of "Sales&Costs" yields
                            // "SalesAndCosts".
                            S = Strings.Replace(XmlConvert.DecodeName(strFname), "&", "And", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                            break;
                        }

                    case 2:
                        {
                            if (Strings.InStr(d, "SourceTableName", CompareMethod.Binary) > 0)
                            {
                                S = Strings.Replace(XmlConvert.DecodeName(sourceTableName), "&", "And", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                            }
                            else if (Strings.InStr(d, "SourceTableNumber", CompareMethod.Binary) > 0)
                            {
                                S = Conversions.ToString(number);
                            }
                            break;
                        }

                    case 3:
                        {
                            if (Strings.InStr(d, "SourceTableName", CompareMethod.Binary) > 0)
                            {
                                S = Strings.Replace(XmlConvert.DecodeName(sourceTableName), "&", "And", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                            }
                            else if (Strings.InStr(d, "SourceRecordNumber", CompareMethod.Binary) > 0)
                            {
                                S = Conversions.ToString(number);
                            }
                            break;
                        }

                    case 4:
                        {
                            if (Strings.InStr(d, "SourceColName", CompareMethod.Binary) > 0)
                            {
                                S = Strings.Replace(XmlConvert.DecodeName(sourceColName), "&", "And", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                            }
                            else if (Strings.InStr(d, "SourceColNumber", CompareMethod.Binary) > 0)
                            {
                                S = Conversions.ToString(number);
                            }
                            break;
                        }
                }
                // When the first part ends in "=", the value becomes a quoted attribute value, so
                // a template `<Table name=` with table "Orders" gives `<Table name="Orders"`.
                // Otherwise the value is appended as an encoded XML name. "Order Items" becomes
                // "Order_x0020_Items", and a number such as 12 becomes "_x0031_2", because a name
                // cannot start with a digit.
                if (Operators.CompareString(Strings.Right(p, 1), "=", false) == 0)
                {
                    p = p + "\"" + S + "\"";
                }
                else
                {
                    p = p + XmlConvert.EncodeName(S);
                }
            }
            // The two extra field templates are joined into one attribute string. It is only used
            // for level 4, where it is appended after a space.
            i = Strings.Trim(GlobModl.tag3Field) + Strings.Trim(GlobModl.tag4Field);
            if (level == 4 & Operators.CompareString(i, "", false) != 0)
            {
                if (Strings.InStr(i, "ColumnDataType", CompareMethod.Binary) > 0)
                {
                    // Keeps the text after the first dot only: "System.Int32" becomes "Int32",
                    // "A.B.C" becomes "B.C", and a name with no dot is kept whole.
                    dataType = Conversions.ToString(Interaction.IIf(Strings.InStr(dataType, ".", CompareMethod.Binary) > 0, Strings.Mid(dataType, Strings.InStr(dataType, ".", CompareMethod.Binary) + 1), dataType));
                    // Every occurrence of the keyword is replaced by the quoted type name, so
                    // `type=ColumnDataType` becomes `type="Int32"`.
                    i = Strings.Replace(i, "ColumnDataType", "\"" + dataType + "\"", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary);
                }
                p = p + " " + i;
            }
            // Catches a trailing "=" left when the second part was empty, or when the extra field
            // text ends in "=". It adds empty quotes, so `name=` becomes `name=""` and the
            // attribute stays well formed.
            if (Operators.CompareString(Strings.Right(p, 1), "=", false) == 0)
            {
                p = p + "\"\"";
            }
            functionReturnValue = Strings.Trim(p);
            return functionReturnValue;
        }

        /// <summary>
        /// Returns the trimmed closing-tag text for a level from the single end template of that
        /// level. number is used only when the template asks for a table or record or column
        /// number. Any other level returns "".
        /// </summary>
        private string BuildEndTag(int level, int number = 0)
        {
            string functionReturnValue = null;
            string p = string.Empty;
            switch (level)
            {
                // database
                case 1:
                    {
                        p = Strings.Trim(GlobModl.tagEndDatabase);
                        break;
                    }
                // table
                case 2:
                    {
                        p = Strings.Trim(GlobModl.tagEndTable);
                        break;
                    }
                // record
                case 3:
                    {
                        p = Strings.Trim(GlobModl.tagEndRecord);
                        break;
                    }

                case 4:
                    {
                        p = Strings.Trim(GlobModl.tagEndField);
                        break;
                    }
            }

            // A "|" marks where the name goes. Text before the first "|" is kept, everything from
            // it on is dropped, and the encoded name or number is appended. Level 1 always appends
            // strFname.
            if (Strings.InStr(p, "|", CompareMethod.Binary) > 0)
            {
                switch (level)
                {
                    case 1:
                        {
                            // Mid keeps the characters before the first "|". For example, a
                            // template "</|SourceTableName" with sourceTableName "Orders" gives
                            // "</Orders". The keyword test looks at the whole template, including
                            // the part after "|".
                            p = Strings.Mid(p, 1, Strings.InStr(p, "|", CompareMethod.Binary) - 1) + XmlConvert.EncodeName(Strings.Replace(XmlConvert.DecodeName(strFname), "&", "And", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary));
                            break;
                        }

                    case 2:
                        {
                            // For levels 2 to 4, a template that has a "|" but neither keyword is
                            // returned unchanged apart from trimming, bar included.
                            if (Strings.InStr(p, "SourceTableName", CompareMethod.Binary) > 0)
                            {
                                p = Strings.Mid(p, 1, Strings.InStr(p, "|", CompareMethod.Binary) - 1) + XmlConvert.EncodeName(Strings.Replace(XmlConvert.DecodeName(sourceTableName), "&", "And", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary));
                            }
                            else if (Strings.InStr(p, "SourceTableNumber", CompareMethod.Binary) > 0)
                            {
                                // A number passes through EncodeName as well, so 7 comes out as
                                // "_x0037_".
                                p = Strings.Mid(p, 1, Strings.InStr(p, "|", CompareMethod.Binary) - 1) + XmlConvert.EncodeName(Conversions.ToString(number));
                            }
                            break;
                        }

                    case 3:
                        {
                            if (Strings.InStr(p, "SourceTableName", CompareMethod.Binary) > 0)
                            {
                                p = Strings.Mid(p, 1, Strings.InStr(p, "|", CompareMethod.Binary) - 1) + XmlConvert.EncodeName(Strings.Replace(XmlConvert.DecodeName(sourceTableName), "&", "And", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary));
                            }
                            else if (Strings.InStr(p, "SourceRecordNumber", CompareMethod.Binary) > 0)
                            {
                                p = Strings.Mid(p, 1, Strings.InStr(p, "|", CompareMethod.Binary) - 1) + XmlConvert.EncodeName(Conversions.ToString(number));
                            }
                            break;
                        }

                    case 4:
                        {
                            if (Strings.InStr(p, "SourceColName", CompareMethod.Binary) > 0)
                            {
                                p = Strings.Mid(p, 1, Strings.InStr(p, "|", CompareMethod.Binary) - 1) + XmlConvert.EncodeName(Strings.Replace(XmlConvert.DecodeName(sourceColName), "&", "And", 1, -1, Microsoft.VisualBasic.CompareMethod.Binary));
                            }
                            else if (Strings.InStr(p, "SourceColNumber", CompareMethod.Binary) > 0)
                            {
                                p = Strings.Mid(p, 1, Strings.InStr(p, "|", CompareMethod.Binary) - 1) + XmlConvert.EncodeName(Conversions.ToString(number));
                            }
                            break;
                        }
                }
            }
            functionReturnValue = Strings.Trim(p);
            return functionReturnValue;
        }

        /// <summary>
        /// Rewrites multi-character sequences as numeric references. It treats each character whose
        /// code is 192 to 253 as the lead of a run and each following character's code minus 128 as
        /// six more bits. The decoded value is written as one of the ᙵ prefix constants, then the
        /// decimal number, then ";". Text between runs is copied unchanged. A string with no lead
        /// character is returned as is, without any progress display.
        /// </summary>
        public string DecodeUTF8(string SourceStr)
        {
            string txtStr = default;
            string DecodeUTF8Ret = default;
            string functionReturnValue = null;
            bool EncodedString = false;
            long i = 0, Lstart = 0, Lend = 0;
            // A quick scan for any character with code 192 to 253 decides whether the slower
            // rewrite below is needed at all.
            i = 192;
            do
            {
                if (Strings.InStr(SourceStr, Conversions.ToString(Strings.Chr(((int)i))), CompareMethod.Binary) > 0)
                {
                    EncodedString = true;
                    break;
                }
                i = i + 1;
            }
            while (!(i > 253));

            if (EncodedString)
            {
                long p1 = default;
                int p2 = default;
                p2 = 1;
                ShowProgress(10, ᙵ.ᡈᙅ);
                // p1 is the number of characters per progress step, the length divided by 80 and
                // rounded. Under 41 characters it rounds to 0, since banker's rounding sends 40/80
                // = 0.5 to 0. i/0.0 is then infinity and no step is shown.
                p1 = ((long)Math.Round(Strings.Len(SourceStr) / 80d));
                Lstart = 1;
                var forLoopEndValue = Strings.Len(SourceStr);
                i = 1;
                while (true)
                {
                    // The bar shows about 10 + i/p1 and stays below 90. With 8000 characters p1 is
                    // 100, so at i = 200 the value 2 exceeds p2 = 1 and 12% is shown. The next
                    // update waits until i/p1 passes 12.
                    if (i / (double)p1 < 80 & i / (double)p1 > p2)
                    {
                        p2 = ((int)Math.Round(Microsoft.VisualBasic.Conversion.Int(10 + i / (double)p1)));
                        ShowProgress(p2, ᙵ.ᡊᙅ);
                    }
                    // Codes come from Strings.Asc, which uses the current ANSI code page, so the
                    // numbers depend on that page. The input must hold the full run after each
                    // lead character, because Mid past the end gives "" and Asc of "" throws
                    // ArgumentException.
                    txtStr = Strings.Mid(SourceStr, ((int)i), 1);
                    if (Strings.Asc(txtStr) >= 192 & Strings.Asc(txtStr) < 254)
                    {
                        Lend = i;
                        // Lead codes 192 to 223 take one following character. For example, codes
                        // 195 and 169 give (195-192)*64 + (169-128) = 233.
                        if (Strings.Asc(txtStr) >= 128 & Strings.Asc(txtStr) < 224)
                        {
                            txtStr = ᙵ.ᡘᙅ + Conversions.ToString((Strings.Asc(txtStr) - 192) * 64 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 1)), 1)) - 128)) + ";";
                            i = i + 1;
                        }
                        else if (Strings.Asc(txtStr) >= 224 & Strings.Asc(txtStr) < 240)
                        {
                            // Lead codes 224 to 239 take two following characters: the lead's low
                            // 4 bits are shifted by 12 and each follower adds 6 bits.
                            txtStr = ᙵ.ᡎᙅ + Conversions.ToString((Strings.Asc(txtStr) - 224) * 4096 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 1)), 1)) - 128) * 64 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 2)), 1)) - 128)) + ";";
                            i = i + 2;
                        }
                        else if (Strings.Asc(txtStr) >= 240 & Strings.Asc(txtStr) < 248)
                        {
                            // Lead codes 240 to 247 take three following characters, with the
                            // lead's low 3 bits shifted by 18.
                            txtStr = ᙵ.ahg + Conversions.ToString((Strings.Asc(txtStr) - 240) * 262144 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 1)), 1)) - 128) * 4096 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 2)), 1)) - 128) * 64 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 3)), 1)) - 128)) + ";";
                            i = i + 3;
                        }
                        else if (Strings.Asc(txtStr) >= 248 & Strings.Asc(txtStr) < 252)
                        {
                            // Lead codes 248 to 251 take four following characters, with the
                            // lead's low 2 bits shifted by 24.
                            txtStr = ᙵ.ᡒᙅ + Conversions.ToString((Strings.Asc(txtStr) - 248) * 16777216 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 1)), 1)) - 128) * 262144 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 2)), 1)) - 128) * 4096 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 3)), 1)) - 128) * 64 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 4)), 1)) - 128)) + ";";
                            i = i + 4;
                        }
                        else if (Strings.Asc(txtStr) >= 252 & Strings.Asc(txtStr) < 254)
                        {
                            // Lead codes 252 and 253 take five following characters, with the
                            // lead's low bit shifted by 30.
                            txtStr = ᙵ.ᡔᙅ + Conversions.ToString((Strings.Asc(txtStr) - 252) * 1073741824 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 1)), 1)) - 128) * 16777216 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 2)), 1)) - 128) * 262144 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 3)), 1)) - 128) * 4096 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 4)), 1)) - 128) * 64 + (Strings.Asc(Strings.Mid(SourceStr, ((int)(i + 5)), 1)) - 128)) + ";";
                            i = i + 5;
                        }
                        // Copies the plain text from Lstart up to just before the lead at Lend,
                        // then the reference. Lstart then moves past the last character of the
                        // run. With i already on that character, the loop's own increment steps to
                        // the next one.
                        DecodeUTF8Ret = DecodeUTF8Ret + Strings.Mid(SourceStr, ((int)Lstart), ((int)(Lend - Lstart))) + txtStr;
                        Lstart = i + 1;
                    }
                    i = i + 1;
                    if (i > forLoopEndValue)
                        break;
                }
                // Appends whatever follows the last run; Mid with a start past the end returns "".
                DecodeUTF8Ret = DecodeUTF8Ret + Strings.Mid(SourceStr, ((int)Lstart));
                functionReturnValue = DecodeUTF8Ret;
            }
            else
            {
                functionReturnValue = SourceStr;
            }
            return functionReturnValue;
        }

        /// <summary>
        /// Maps the one-letter codes C, P, R, U, V and O to ᙵ name constants. The comparison is
        /// case-sensitive, so "c" is not matched. Any other code, including null (which
        /// CompareString treats as ""), gives "".
        /// </summary>
        public string ConstraintTypeName(string cnstrType)
        {
            string functionReturnValue = null;
            string cT = cnstrType;
            if (Operators.CompareString(cT, "C", false) == 0)
            {
                functionReturnValue = ᙵ.ᡖᙅ;
            }
            else if (Operators.CompareString(cT, "P", false) == 0)
            {
                functionReturnValue = ᙵ.ᡀᙅ;
            }
            else if (Operators.CompareString(cT, "R", false) == 0)
            {
                functionReturnValue = ᙵ.ᡚᙅ;
            }
            else if (Operators.CompareString(cT, "U", false) == 0)
            {
                functionReturnValue = ᙵ.ᡙᙅ;
            }
            else if (Operators.CompareString(cT, "V", false) == 0)
            {
                functionReturnValue = ᙵ.ᡞᙅ;
            }
            else if (Operators.CompareString(cT, "O", false) == 0)
            {
                functionReturnValue = ᙵ.ᡠᙅ;
            }
            else
            {
                functionReturnValue = "";
            }
            return functionReturnValue;
        }

        // Save the table to the database
        private bool SaveCellToDatabase()
        {
            DataRow cRow = default;
            bool ActionSucceeded = false;

            bool success;
            DataGridColumnStyle cS;
            string ColVal;
            int i;
            DataTable dTbl;
            int rndTry;
            frmRegister rDlg;
            Exception err;


            // If no table is selected then quit
            if (GlobModl.tableName == null)
            {
                return ActionSucceeded;
            }

            // Only Oracle tables are saved here
            if (!(GlobModl.fType > 4 & Operators.CompareString(dsSource.Tables[GlobModl.tableName].Prefix, "Table", false) == 0))
            {
                return ActionSucceeded;
            }

            // Randomly display the registration dialog box
            if (GlobModl.bConsoleAppExprd)
            {
                // Rnd lies in [0,1), so Int(7*r + 1) gives 1 to 7 and the value 3 comes up about
                // one call in seven. On that path the method returns true and nothing is written.
                rndTry = ((int)Math.Round(Conversion.Int(7.0f * VBMath.Rnd() + 1)));
                if (rndTry == 3)
                {
                    rDlg = new frmRegister();
                    var withBlock = rDlg;
                    withBlock.curAppName = "XML Converter";
                    withBlock.frmNumber = "48572";
                    withBlock.frmHeight = 1024;
                    withBlock.ShowDialog();
                    withBlock.Dispose();
                    rDlg = null;
                    ActionSucceeded = true;
                    return ActionSucceeded;
                }
            }

            // If wasn't a modification
            if (isTableEmpty & editedRow == (dsSource.Tables[0].Rows.Count > 0 ? DataGrid1.CurrentRowIndex : 0))
            {
                // == binds tighter than &. This is reached when isTableEmpty is set and editedRow equals the
                // current row, or 0 for an empty table.
                ActionSucceeded = true;
                return ActionSucceeded;
            }

            // Check if data was not really edited
            try
            {
                // Compares the grid cell with currentCellValue. A DBNull cell or an empty table
                // reads as null, and CompareString treats null and "" as equal, so leaving an
                // empty cell empty counts as no change.
                if ((this.dsSource.Tables[GlobModl.tableName].Rows.Count == 0))
                {
                    ColVal = null;
                }
                else if ((Information.IsDBNull(DataGrid1[currentRow, currentColumn])))
                {
                    ColVal = null;
                }
                else
                {
                    ColVal = Conversions.ToString(DataGrid1[currentRow, currentColumn]);
                }
                if (Operators.CompareString(ColVal, currentCellValue, false) == 0)
                {
                    ActionSucceeded = true;
                    return ActionSucceeded;
                }
            }
            catch (Exception e3)
            {
                // Any error while reading the cell, such as an index out of range, returns true
                // silently: nothing is saved and no message is shown.
                ProjectData.SetProjectError(e3);
                err = e3;
                ActionSucceeded = true;
                ProjectData.ClearProjectError();
                return ActionSucceeded;
            }
            // Try to save it
            dTbl = this.dsSource.Tables[0];
            cS = DataGrid1.TableStyles[0].GridColumnStyles[currentColumn];
            success = false;

            try
            {
                // Reloads the whole table from the database only to learn its current row count
                // RCount, which decides between INSERT and UPDATE below. With 5 rows in the
                // database, grid row 5 is inserted and grid row 2 is updated.
                DataSet tempSet = new DataSet();
                var tempAdapt = new System.Data.OleDb.OleDbDataAdapter();
                tempAdapt.TableMappings.Add("Table", "RCnt");
                string newSql = "select * from " + GlobModl.tableName;
                System.Data.OleDb.OleDbCommand updtCmd = new System.Data.OleDb.OleDbCommand(newSql, ADODataBase);
                updtCmd.CommandType = CommandType.Text;
                tempAdapt.SelectCommand = updtCmd;
                tempAdapt.Fill(tempSet);
                tempAdapt.Dispose();
                tempSet.AcceptChanges();

                updtCmd.Cancel();
                DataTable tempTbl = tempSet.Tables["RCnt"];
                long RCount = tempTbl.Rows.Count;
                // For each column, svString holds the SQL text placed in the statement ("?",
                // "Null" or a to_date call). svValue holds the parameter text and stays null where
                // no parameter is bound. Both arrays are one longer than the column count.
                string[] svString = new string[tempTbl.Columns.Count + 1];
                string[] svValue = new string[tempTbl.Columns.Count + 1];
                int imax;
                // A grid row at or beyond the database row count is new, so every column is
                // prepared for an INSERT. Otherwise only column currentColumn is prepared for an UPDATE.
                i = RCount <= this.currentRow ? 0 : currentColumn;
                imax = RCount <= this.currentRow ? tempTbl.Columns.Count - 1 : currentColumn;
                while (i <= imax)
                {
                    // For empty value then NULL element
                    if ((Information.IsDBNull(DataGrid1[currentRow, i])))
                    {
                        svString[i] = "Null";
                    }
                    // Text
                    else if (XlsColDataType(Strings.Mid(tempTbl.Columns[i].DataType.ToString(), 8)) < 2)
                    {
                        svValue[i] = Conversions.ToString(DataGrid1[currentRow, i]);
                        svString[i] = "?";
                        // Date time
                    }
                    else if (XlsColDataType(Strings.Mid(tempTbl.Columns[i].DataType.ToString(), 8)) == 2)
                    {
                        // Written as mm/dd/yyyy HH24:MI:SS whatever the culture, for the first to_date below.
                        svValue[i] = Conversions.ToDate(DataGrid1[currentRow, i]).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
                        svString[i] = "?";
                        // The date branch binds the text through to_date so the database parses it
                        // with the pattern written above, independent of its own date settings.
                        if (Strings.InStr(svValue[i], "/", CompareMethod.Binary) != 0)
                        {
                            svString[i] = "to_date(?,'mm/dd/yyyy HH24:MI:SS')";
                        }
                        else if (Strings.InStr(svValue[i], "/", CompareMethod.Binary) == 0 & Strings.InStr(svValue[i], ":", CompareMethod.Binary) != 0)
                        {
                            svString[i] = "to_date(?,'HH24:MI:SS')";
                        }
                        // Time
                    }
                    else if (XlsColDataType(Strings.Mid(tempTbl.Columns[i].DataType.ToString(), 8)) == 3)
                    {
                        svValue[i] = Conversions.ToString(DataGrid1[currentRow, i]);
                        svString[i] = "?";
                        // MoneyCurrency
                    }
                    else if (XlsColDataType(Strings.Mid(tempTbl.Columns[i].DataType.ToString(), 8)) == 4)
                    {
                        svString[i] = "Null";
                        // Short Number
                    }
                    else if (XlsColDataType(Strings.Mid(tempTbl.Columns[i].DataType.ToString(), 8)) == 6)
                    {
                        svValue[i] = Conversions.ToString(DataGrid1[currentRow, i]);
                        svString[i] = "?";
                        // Long Number
                    }
                    else if (XlsColDataType(Strings.Mid(tempTbl.Columns[i].DataType.ToString(), 8)) == 7)
                    {
                        svValue[i] = Conversions.ToString(DataGrid1[currentRow, i]);
                        svString[i] = "?";
                        // Float Number
                    }
                    else if (XlsColDataType(Strings.Mid(tempTbl.Columns[i].DataType.ToString(), 8)) == 8)
                    {
                        svValue[i] = Conversions.ToString(DataGrid1[currentRow, i]);
                        svString[i] = "?";
                        // Decimal Number
                    }
                    else if (XlsColDataType(Strings.Mid(tempTbl.Columns[i].DataType.ToString(), 8)) == 9)
                    {
                        svValue[i] = Conversions.ToString(DataGrid1[currentRow, i]);
                        svString[i] = "?";
                    }
                    // All the others none
                    i = i + 1;
                }
                // Add or update the row
                if (RCount <= this.currentRow)
                {
                    success = true;
                    // Insert a new row
                    newSql = "INSERT into " + GlobModl.tableName + " values(";
                    for (i = 0; i <= tempTbl.Columns.Count - 1; i++)
                    {
                        newSql = newSql + svString[i] + ", ";
                    }
                    newSql = Strings.Mid(newSql, 1, Strings.Len(newSql) - 2) + ")";
                    updtCmd = new System.Data.OleDb.OleDbCommand(newSql, this.ADODataBase);
                    // OleDb binds "?" parameters by position. Adding values in column order and
                    // skipping null entries keeps them lined up with the placeholders from left to
                    // right.
                    for (i = 0; i <= tempTbl.Columns.Count - 1; i++)
                    {
                        if (svValue[i] != null)
                        {
                            updtCmd.Parameters.AddWithValue("?", svValue[i]);
                        }
                    }
                    updtCmd.ExecuteNonQuery();

                    updtCmd.Cancel();
                }
                else
                {
                    // Update an old row
                    try
                    {
                        // If currentRow is outside dTbl, the error is swallowed and cRow stays
                        // null. Reading ROWID below then throws into the outer handler, which
                        // resets the cell and returns false.
                        cRow = dTbl.Rows[this.currentRow];
                    }
                    catch (Exception e4)
                    {
                        ProjectData.SetProjectError(e4);
                        ProjectData.ClearProjectError();
                    }
                    // The row is addressed by its ROWID from dTbl, so dTbl must include a ROWID
                    // column. Only column currentColumn changes.
                    newSql = "UPDATE " + GlobModl.tableName + " SET " + dTbl.Columns[currentColumn].ColumnName + "=" + svString[currentColumn] + " where ROWID=?";
                    string rowId = Conversions.ToString(cRow["ROWID"]);
                    updtCmd = new System.Data.OleDb.OleDbCommand(newSql, this.ADODataBase);
                    if (svValue[currentColumn] != null)
                    {
                        // The value parameter must be added before the ROWID, because the
                        // placeholders read left to right as SET column=? then ROWID=?. A Null
                        // assignment binds only the ROWID.
                        updtCmd.Parameters.AddWithValue("?", svValue[currentColumn]);
                    }
                    updtCmd.Parameters.AddWithValue("?", rowId);
                    updtCmd.ExecuteNonQuery();

                    updtCmd.Cancel();
                }
                // COMMIT is sent as its own statement on ADODataBase after either the INSERT or the
                // UPDATE.
                updtCmd = new System.Data.OleDb.OleDbCommand("COMMIT", ADODataBase);
                updtCmd.ExecuteNonQuery();
                updtCmd.Cancel();

                // success is set only on the INSERT path. After an insert the grid is rebound and
                // the cursor returns to row currentRow.
                if (success)
                {
                    // FillTableForEdit runs before SetDataBinding so the grid binds the table as
                    // it stands after the insert.
                    FillTableForEdit();
                    DataGrid1.SetDataBinding(dsSource, GlobModl.tableName);
                    DataGrid1.Refresh();
                    DataGrid1.CurrentRowIndex = currentRow;
                }

                ActionSucceeded = true;
            }
            catch (Exception e6)
            {
                ProjectData.SetProjectError(e6);
                err = e6;
                // The message shows the provider's text. The code that follows undoes the local
                // edit so the grid matches the database again.
                MessageBox.Show(err.Message, "Oracle Database Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                // After a failed INSERT the unsaved row is removed locally. After a failed UPDATE
                // the cell is reset to currentCellValue, with an empty currentCellValue restored as DBNull. AcceptChanges
                // leaves neither pending. Errors here also return false.
                if (success)
                {
                    try
                    {
                        try
                        {
                            cRow = dTbl.Rows[this.currentRow];
                        }
                        catch (Exception e7)
                        {
                            ProjectData.SetProjectError(e7);
                            ProjectData.ClearProjectError();
                        }
                        // The deleted row is committed locally by AcceptChanges, so it disappears
                        // from the grid instead of staying marked as deleted.
                        cRow.Delete();
                        dTbl.AcceptChanges();
                        dsSource.AcceptChanges();
                        dsSource.GetChanges();
                        DataGrid1.SetDataBinding(dsSource, GlobModl.tableName);
                        DataGrid1.Refresh();
                    }
                    catch (Exception e8)
                    {
                        ProjectData.SetProjectError(e8);
                        ActionSucceeded = false;
                        ProjectData.ClearProjectError();
                        return ActionSucceeded;
                    }
                }
                else
                {
                    try
                    {
                        cRow = dTbl.Rows[this.currentRow];
                        cRow.BeginEdit();
                        // IIf picks DBNull for an empty saved value and the saved text otherwise,
                        // so the cell shows what it held before the edit.
                        cRow[currentColumn] = System.Runtime.CompilerServices.RuntimeHelpers.GetObjectValue(Interaction.IIf(Operators.CompareString(this.currentCellValue, string.Empty, false) == 0, System.DBNull.Value, currentCellValue));
                        cRow.AcceptChanges();
                        dsSource.AcceptChanges();
                        dsSource.GetChanges();
                        DataGrid1.Refresh();
                    }
                    catch (Exception e9)
                    {
                        ProjectData.SetProjectError(e9);
                        ActionSucceeded = false;
                        ProjectData.ClearProjectError();
                        return ActionSucceeded;
                    }
                }
                // Reaching here means the local state was restored after a failed save, so the
                // method reports failure to its caller.
                ActionSucceeded = false;
                ProjectData.ClearProjectError();
            }

            return ActionSucceeded;
        }
    }
}
