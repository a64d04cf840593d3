/*
 * Converts one text input file, named by GlobModl.strPath, into a table in a temporary Access
 * database reached through OLE DB. It returns true on success and false after any failure. The
 * whole file is read into one string and normalised. For delimited or ODBC input that string is
 * split into a grid; other input is later cut at GlobModl.EOF_Marker and inserted piece by piece.
 * From the grid come each column's field name, a type flag and the longest value length, which
 * build a CREATE TABLE statement; each data row is then sent as an INSERT over the same
 * connection. Any earlier temporary database is deleted and WriteTempMdb is called before that
 * connection is opened.
 */
using System;
using System.IO;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data.OleDb;
using System.Windows.Forms;

namespace XMLConverter
{
	public partial class frmMain : System.Windows.Forms.Form
	{
		/// <summary>
		/// Returns true once the table is created and all rows are inserted; failure paths return
		/// false, some after a message box and some silently. Passing ODBC as true takes the table
		/// name from the connection string and forces a comma separator. It also treats the input
		/// as delimited even when GlobModl.Delimited is false.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public bool Txt2Mdb(bool ODBC = false)
		{
			string[] SqlArr;
			string[] FldArr;
			string[] RowArr;
			string[] TypFlg;
			int iCharLen;
			int iFile;
			string strLine;
			long i;
			string Buff;
			bool Table_Exists;
			string strFld;
			string strFldx;
			long lPos;
			long lPos2;
			int f;
			int m;
			long laPos;
			long laPos2;
			long lCols;
			long lRows;
			int iRow;
			string strSql;
			string[,] SplitArr;
			bool bRtn;
			// In file mode the table name comes from strFname. In ODBC mode it comes from
			// GlobModl.db_ConnStr, or from strGLOBAL_NO_OASIS_EXE_FOUND when that string is empty.
			string tmpTbl = StringType.FromObject(Interaction.IIf(!ODBC, strFname, RuntimeHelpers.GetObjectValue(Interaction.IIf(StringType.StrCmp(GlobModl.db_ConnStr, "", false) == 0, GlobModl.strGLOBAL_NO_OASIS_EXE_FOUND, GlobModl.db_ConnStr))));
			// Everything from the last dot on is dropped, so "orders.txt" gives "orders"; a name
			// without a dot is kept whole.
			lPos = Strings.InStrRev(tmpTbl, ".", -1, CompareMethod.Binary);
			if (lPos > 0)
			{
				tmpTbl = Strings.Left(tmpTbl, (int)(lPos - 1));
			}

			// RightFieldName is applied to the table name here, just as it is applied to header
			// field names further down.
			tmpTbl = RightFieldName(tmpTbl);

			#region "Check for valid Output File Name"
			// The input file is opened for reading and closed at once, only to prove it can be
			// opened; a failure returns false without any message.
			strLine = GlobModl.strPath;
			iFile = FileSystem.FreeFile();
			try
			{
				FileSystem.FileOpen(iFile, strLine, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1);
				FileSystem.FileClose(checked( new int[] {iFile}));
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				bRtn = false;
				ProjectData.ClearProjectError();
				return bRtn;
			}

			// i keeps the original file length; the fixed-width import further down stops once its
			// read position passes this value.
			i = FileSystem.FileLen(strLine);
			if (i == 0L)
			{
				MessageBox.Show(GlobModl.strPath + GlobModl.strGLOBAL_CANT_OPEN_OUTPUT_FILE, GlobModl.strGLOBAL_CANT_OPEN_OUTPUT_FILE_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				bRtn = false;
				return bRtn;
			}
			// In Binary mode FileGet fills a string with as many characters as it already holds. A
			// buffer of spaces as long as the file therefore reads the whole file in one call.
			Buff = new string(' ', (int)FileSystem.FileLen(strLine));
			try
			{
				iFile = FileSystem.FreeFile();
				FileSystem.FileOpen(iFile, strLine, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1);
				FileSystem.FileGet(iFile, ref Buff, -1L, false);
				FileSystem.FileClose(checked( new int[] {iFile}));
				// A line break is added when the last character is not a line feed. The final line
				// then also ends in a carriage return and is counted as a row by the scans below.
				if (StringType.StrCmp(Strings.Right(Buff, 1), Constants.vbLf, false) != 0)
				{
					Buff += Constants.vbCrLf;
				}

				// Certain character codes become apostrophes or are removed before any splitting,
				// so separators and row breaks are searched for in the cleaned text.
				Buff = Strings.Replace(Buff, Strings.Chr(145).ToString(), "'", 1, -1, CompareMethod.Binary);
				Buff = Strings.Replace(Buff, Strings.Chr(146).ToString(), "'", 1, -1, CompareMethod.Binary);
				Buff = Strings.Replace(Buff, Strings.Chr(160).ToString() + Strings.Chr(129).ToString(), "", 1, -1, CompareMethod.Binary);
				Buff = Strings.Replace(Buff, Strings.Chr(130).ToString(), "", 1, -1, CompareMethod.Binary);
				if (Strings.Len(Buff) > 0)
				{
					// When the Asc values of the first two characters are -17 and -69, those two
					// characters are replaced by "|:".
					if (StringType.StrCmp(Conversions.ToString(Strings.Asc(Strings.Mid(Buff, 1, 1))), "-17", false) == 0)
					{
						if (StringType.StrCmp(Conversions.ToString(Strings.Asc(Strings.Mid(Buff, 2, 1))), "-69", false) == 0)
						{
							Buff = "|:" + Strings.Mid(Buff, 3);
						}
					}
				}
				// A carriage return is inserted between "|:" or "|¨" and a bare line feed that
				// follows, because rows are found by searching for carriage returns.
				Buff = Strings.Replace(Buff, "|:" + Strings.Chr(10), "|:" + Strings.Chr(13) + Strings.Chr(10), 1, -1, CompareMethod.Binary);
				Buff = Strings.Replace(Buff, "|¨" + Strings.Chr(10), "|¨" + Strings.Chr(13) + Strings.Chr(10), 1, -1, CompareMethod.Binary);
				// Further character codes become a hyphen or "...", or are dropped.
				Buff = Strings.Replace(Buff, Conversions.ToString(Strings.Chr(150)), "-", 1, -1, CompareMethod.Binary);
				Buff = Strings.Replace(Buff, Conversions.ToString(Strings.Chr(133)), "...", 1, -1, CompareMethod.Binary);
				Buff = Strings.Replace(Buff, Conversions.ToString(Strings.Chr(160)), "", 1, -1, CompareMethod.Binary);
				Buff = Strings.Replace(Buff, Conversions.ToString(Strings.Chr(151)), "-", 1, -1, CompareMethod.Binary);
			}
			catch (Exception ex4)
			{
				ProjectData.SetProjectError(ex4);
				bRtn = false;
				ProjectData.ClearProjectError();
				return bRtn;
			}
			#endregion // Valid Output File Name

			// These are the defaults for input that is neither delimited nor ODBC: no rows, one
			// column and a minimal grid, so the arrays sized below still exist.
			lRows = 0L;
			lCols = 1L;
			SplitArr = new string[1, 2];
			// A separator setting equal to strGLOBAL_TAB, after trimming and upper-casing, means a
			// tab; any other value is used as given. Since that value may be longer than one
			// character, its length is kept.
			string strSplit = Conversions.ToString(Interaction.IIf(StringType.StrCmp(Strings.Trim(Strings.UCase(GlobModl.DelimitedChr)), GlobModl.strGLOBAL_TAB, false) == 0, (object)'\t', (object)GlobModl.DelimitedChr));
			if (ODBC)
			{
				strSplit = GlobModl.strComma;
			}

			int strSplitLen = Strings.Len(strSplit);
			Table_Exists = false;
			try
			{
				if (GlobModl.Delimited || ODBC)
				{
					// Rows are counted as carriage returns, with each match moving lPos just past
					// it; "a\r\nb\r\n" yields two rows.
					lPos = 1L;
					while (true)
					{
						lPos2 = Strings.InStr(Strings.Mid(Buff, (int)lPos), Strings.Chr(13).ToString(), CompareMethod.Binary);
						if (lPos2 == 0L)
						{
							break;
						}

						lPos += lPos2;
						lRows += 1L;
					}

					if (lRows > 0L)
					{
						lPos2 = Strings.InStr(Buff, Strings.Chr(10).ToString(), CompareMethod.Binary);
						// The header is the text before the first line feed, with all double
						// quotes removed. Only this header is used to count columns.
						strLine = Strings.Replace(Strings.Mid(Buff, 1, (int)(lPos2 - 1L)), Strings.Chr(34).ToString(), "", 1, -1, CompareMethod.Binary);
						lPos = 1L;
						while (true)
						{
							// Each separator found adds a column, so the header "a,b,c" with a
							// comma separator gives lCols of 3.
							lPos2 = Strings.InStr(Strings.Mid(strLine, (int)lPos), strSplit, CompareMethod.Binary);
							if (lPos2 == 0L)
							{
								break;
							}

							try
							{
								// Table_Exists turns true when the character before this separator
								// and the first character of the current field both equal the
								// line's first character, meaning fields are wrapped in that
								// character. It is overwritten at each separator, so the last one
								// examined decides. A read out of range counts as false.
								Table_Exists = StringType.StrCmp(Strings.Mid(strLine, 1, 1), Strings.Mid(strLine, (int)(lPos + lPos2 - 2L), 1), false) == 0 & StringType.StrCmp(Strings.Mid(strLine, (int)lPos, 1), Strings.Mid(strLine, 1, 1), false) == 0;
							}
							catch (Exception ex6)
							{
								ProjectData.SetProjectError(ex6);
								Table_Exists = false;
								ProjectData.ClearProjectError();
							}
							lPos += lPos2;
							lCols += 1;
						}
						// In ODBC mode lCols equals the number of separators in the header rather
						// than one more.
						if (ODBC)
						{
							lCols -= 1;
						}

						// When the configured separator never occurs, the upper-cased last three
						// characters of the path pick a fallback: a comma when they equal
						// strGLOBAL_CSV, a tab when they equal strGLOBAL_TDF. The header is then
						// counted again with that separator.
						if (lCols == 1 && !ODBC)
						{
							if (StringType.StrCmp(Strings.UCase(Strings.Mid(GlobModl.strPath, Strings.Len(GlobModl.strPath) - 2)), GlobModl.strGLOBAL_CSV, false) == 0)
							{
								strSplit = ",";
							}
							if (StringType.StrCmp(Strings.UCase(Strings.Mid(GlobModl.strPath, Strings.Len(GlobModl.strPath) - 2)), GlobModl.strGLOBAL_TDF, false) == 0)
							{
								strSplit = Constants.vbTab;
							}

							// Both fallbacks are one character long, so the stored separator
							// length is reset to match.
							strSplitLen = 1;
							lPos = 1L;
							while (true)
							{
								lPos2 = Strings.InStr(Strings.Mid(strLine, (int)lPos), strSplit, CompareMethod.Binary);
								if (lPos2 == 0L)
								{
									break;
								}

								try
								{
									Table_Exists = StringType.StrCmp(Strings.Mid(strLine, 1, 1), Strings.Mid(strLine, (int)(lPos + lPos2 - 2L), 1), false) == 0 & StringType.StrCmp(Strings.Mid(strLine, (int)lPos, 1), Strings.Mid(strLine, 1, 1), false) == 0;
								}
								catch (Exception ex7)
								{
									ProjectData.SetProjectError(ex7);
									Table_Exists = false;
									ProjectData.ClearProjectError();
								}
								lPos += lPos2;
								lCols += 1;
							}
						}

						// The grid has one row per counted line and one column per field, plus a
						// spare slot in each dimension. Row indexes start at 0 for the first line.
						SplitArr = new string[(int)lRows + 1, (int)lCols + 1];
						m = 0;
						lPos = 1L;
						while (true)
						{
							lPos2 = Strings.InStr(Strings.Mid(Buff, (int)lPos), Strings.Chr(13).ToString(), CompareMethod.Binary);
							if (lPos2 == 0L)
							{
								break;
							}
							strLine = Strings.Replace(Strings.Mid(Buff, (int)lPos, (int)(lPos2 - 1L)), Strings.Chr(10).ToString(), "", 1, -1, CompareMethod.Binary);
							// A separator is appended when the line does not already end in one,
							// so the loop below also finds the last field; "a,b" becomes "a,b,".
							if (StringType.StrCmp(Strings.Right(strLine, strSplitLen), strSplit, false) != 0)
							{
								strLine += strSplit;
							}

							f = 0;
							laPos = 1L;
							while (true)
							{
								try
								{
									laPos2 = Strings.InStr(Strings.Mid(strLine, (int)laPos), strSplit, CompareMethod.Binary);
									if (laPos2 == 0L)
									{
										break;
									}

									// With wrapped fields, one character is skipped at each end:
									// for "'ab'," laPos is 1 and laPos2 is 5, so Mid(line, 2, 2)
									// stores "ab". A field beyond the grid width throws, which
									// ends this row's loop and keeps the fields already stored.
									SplitArr[m, f] = Strings.Mid(strLine, Conversions.ToInteger(Operators.AddObject(laPos, Interaction.IIf(Table_Exists, (object)1, (object)0))), Conversions.ToInteger(Operators.SubtractObject(laPos2 - 1L, Interaction.IIf(Table_Exists, (object)2, (object)0))));
									// laPos2 is relative to laPos, so laPos + laPos2 - 1 is the
									// separator's absolute position, and adding the separator
									// length lands on the next field.
									laPos += laPos2 + strSplitLen - 1L;
									f += 1;
								}
								catch (Exception ex8)
								{
									ProjectData.SetProjectError(ex8);
									ProjectData.ClearProjectError();
									break;
								}
							}

							lPos += lPos2;
							m += 1;
						}
					}
				}
			}
			catch (Exception ex10)
			{
				ProjectData.SetProjectError(ex10);
				bRtn = false;
				ProjectData.ClearProjectError();
				return bRtn;
			}

			// Each of these arrays is filled per column or per row. RowArr gets one value list per
			// line, SqlArr each column's longest length as text, FldArr the field names and TypFlg
			// the inferred type flag.
			RowArr = new string[(int)lRows + 1];
			SqlArr = new string[(int)lCols + 1];
			FldArr = new string[(int)lCols + 1];
			TypFlg = new string[(int)lCols + 1];

			#region "Build Table Structure"
			try
			{
				Refresh();
				ShowProgress(20, GlobModl.strGLOBAL_DELETE_EXISTING_FILES);
				// If a temporary database from an earlier run exists, ADOAccess and ADODataBase
				// are closed and disposed. Files in TempDir matching strGLOBAL_TWO_WILD_CARDS are
				// then deleted; errors in either step are ignored.
				FileInfo fi = new FileInfo(GlobModl.TempDir + GlobModl.JRO_MDB_NAME);
				if (fi.Exists)
				{
					try
					{
						ADOAccess.Close();
						ADOAccess.Dispose();
						ADODataBase.Close();
						ADODataBase.Dispose();
					}
					catch (Exception ex12)
					{
						ProjectData.SetProjectError(ex12);
						ProjectData.ClearProjectError();
					}
					try
					{
						FileSystem.Kill(GlobModl.TempDir + GlobModl.strGLOBAL_TWO_WILD_CARDS);
					}
					catch (Exception ex14)
					{
						ProjectData.SetProjectError(ex14);
						ProjectData.ClearProjectError();
					}
				}

				// The stub in the application folder must exist before WriteTempMdb is called;
				// without it a message is shown and false is returned.
				FileInfo infoJro = new FileInfo(GlobModl.AppPath + GlobModl.JRO_ZIP_STUB_NAME);
				if (!infoJro.Exists)
				{
					MessageBox.Show(GlobModl.strGLOBAL_NO_MDB_FILE, GlobModl.strGLOBAL_NO_MDB_FILE_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Hand);
					bRtn = false;
					return bRtn;
				}
				WriteTempMdb();
			}
			catch (Exception ex16)
			{
				ProjectData.SetProjectError(ex16);
				MessageBox.Show(ex16.Message, GlobModl.strGLOBAL_WARNING);
				bRtn = false;
				ProjectData.ClearProjectError();
				return bRtn;
			}
			#endregion // Build Table Structure

			#region "Create Table"
			try
			{
				Refresh();
				ShowProgress(30, GlobModl.strGLOBAL_ADO_REFERENCE);
				// All DDL and inserts use this one connection, and each later failure path closes
				// it before returning.
				string strCon = GlobModl.ACCESS_OPENSTR + GlobModl.TempDir + GlobModl.JRO_MDB_NAME;
				OleDbConnection cn = new OleDbConnection(strCon);
				cn.Open();
				Refresh();
				ShowProgress(50, GlobModl.strGLOBAL_CREATE_TABLE);
				strSql = GlobModl.strCRT_TBL + tmpTbl + GlobModl.strGLOBAL_OPEN_PAREN;
				// Input that is neither delimited nor ODBC takes its table definition from tmpTbl
				// followed by strGLOBAL_2ND_SQTBL, instead of from derived columns.
				if (!GlobModl.Delimited && !ODBC)
				{
					strSql += tmpTbl + GlobModl.strGLOBAL_2ND_SQTBL;
				}
				else
				{
					if (lRows != 0L)
					{
						// Without a header row, fields are named F1, F2 and so on in column order.
						if (!GlobModl.allowHdr)
						{
							for (lPos = 0L; lPos <= lCols - 1; lPos++)
							{
								FldArr[(int)lPos] = "F" + Conversions.ToString(lPos + 1);
							}
						}

						// Every line is visited, including the header line, which supplies names
						// instead of values.
						for (iRow = 1; iRow <= (int)lRows; iRow++)
						{
							for (lPos = 0L; lPos <= lCols - 1; lPos++)
							{
								try
								{
									// Cleaning a cell maps some character codes, replaces each
									// apostrophe with strGLOBAL_DOUBLE_SINGLE_QUOTES and swaps
									// strGLOBAL_START_OLE for strGLOBAL_END_OLE. Any failure
									// during cleaning leaves the cell empty.
									strFldx = SplitArr[iRow - 1, (int)lPos];
									strFldx = Strings.Replace(strFldx, Strings.Chr(146).ToString(), "'", 1, -1, CompareMethod.Binary);
									strFldx = Strings.Replace(strFldx, Strings.Chr(180).ToString(), "'", 1, -1, CompareMethod.Binary);
									strFldx = Strings.Replace(strFldx, Strings.Chr(150).ToString(), "-", 1, -1, CompareMethod.Binary);
									strFldx = Strings.Replace(strFldx, "'", GlobModl.strGLOBAL_DOUBLE_SINGLE_QUOTES, 1, -1, CompareMethod.Binary);
									strFldx = Strings.Replace(strFldx, GlobModl.strGLOBAL_START_OLE, GlobModl.strGLOBAL_END_OLE, 1, -1, CompareMethod.Binary);
									// When strGLOBAL_SPLIT_MARKER occurs after the first
									// character, "&H" is removed and the result is trimmed.
									if (Strings.InStr(strFldx, GlobModl.strGLOBAL_SPLIT_MARKER, CompareMethod.Binary) > 1)
									{
										strFldx = Strings.Trim(Strings.Replace(strFldx, "&H", "", 1, -1, CompareMethod.Binary));
									}
								}
								catch (Exception ex18)
								{
									ProjectData.SetProjectError(ex18);
									strFldx = "";
									ProjectData.ClearProjectError();
								}

								// An empty header cell is named F plus its column number. A name
								// equal to an earlier column's name gets strGLOBAL_UNDERSCORE and
								// its own column number appended, so a second "Name" in column 2
								// ends in that text and 2. Later columns are still unset and never
								// match.
								if (iRow == 1 && GlobModl.allowHdr)
								{
									if (StringType.StrCmp(strFldx, "", false) == 0)
									{
										FldArr[(int)lPos] = "F" + Conversions.ToString(lPos + 1);
									}
									else
									{
										FldArr[(int)lPos] = RightFieldName(strFldx.ToString());
										for (int iCol = 0; iCol <= lCols - 1L; iCol++)
										{
											if (!(iCol == (int)lPos) & StringType.StrCmp(FldArr[iCol], FldArr[(int)lPos], false) == 0)
											{
												FldArr[(int)lPos] = FldArr[(int)lPos] + GlobModl.strGLOBAL_UNDERSCORE + Conversions.ToString(lPos + 1);
												break;
											}
										}
									}
								}
								else
								{
									// The first non-empty value sets the flag: date if it converts
									// to a date, else integer if it converts to a long, else text.
									// A later value that fails to convert demotes an integer or
									// date column to text, and text is never promoted back. An
									// empty cell seen before any value fixes the column as text.
									if (StringType.StrCmp(strFldx, "", false) != 0)
									{
										//datatype of field
										if (StringType.StrCmp(TypFlg[(int)lPos], "", false) == 0)
										{
											try
											{
												Conversions.ToDate(strFldx);
												TypFlg[(int)lPos] = GlobModl.strGLOBAL_DATEFLG;
											}
											catch (Exception except)
											{
												ProjectData.SetProjectError(except);
												try
												{
													Conversions.ToLong(strFldx);
													TypFlg[(int)lPos] = GlobModl.strGLOBAL_INTFLG;
												}
												catch (Exception ex22)
												{
													ProjectData.SetProjectError(ex22);
													TypFlg[(int)lPos] = GlobModl.strGLOBAL_TEXTFLG;
													ProjectData.ClearProjectError();
												}
												ProjectData.ClearProjectError();
											}
										}
										else
										{
											try
											{
												if (StringType.StrCmp(TypFlg[(int)lPos], GlobModl.strGLOBAL_INTFLG, false) == 0)
												{
													Conversions.ToLong(strFldx);
												}
												else if (StringType.StrCmp(TypFlg[(int)lPos], GlobModl.strGLOBAL_DATEFLG, false) == 0)
												{
													Conversions.ToDate(strFldx);
												}
											}
											catch (Exception except)
											{
												ProjectData.SetProjectError(except);
												TypFlg[(int)lPos] = GlobModl.strGLOBAL_TEXTFLG;
												ProjectData.ClearProjectError();
											}
										}
									}
									else if (StringType.StrCmp(TypFlg[(int)lPos], "", false) == 0)
									{
										TypFlg[(int)lPos] = GlobModl.strGLOBAL_TEXTFLG;
									}
									//length of field
									if (Strings.Len(strFldx) > Conversions.ToInteger(SqlArr[(int)lPos]))
									{
										// The longest length is kept as text; an entry that is
										// still unset converts to 0.
										SqlArr[(int)lPos] = Conversions.ToString(Strings.Len(strFldx));
									}

									// Values are wrapped in AccessQuote, and an empty value
									// becomes the literal Null.
									strFldx = GlobModl.AccessQuote + strFldx + GlobModl.AccessQuote;
									if (StringType.StrCmp(strFldx, GlobModl.AccessQuote + GlobModl.AccessQuote, false) == 0)
									{
										strFldx = "Null";
									}

									// Each value is stored after the "$^´@%" marker and followed
									// by ", ". A row with "a" and an empty cell holds the marker,
									// quoted a, a comma and space, the marker again, Null, and a
									// final comma and space.
									RowArr[iRow - 1] = RowArr[iRow - 1] + "$^´@%" + strFldx + ", "; // For each Row, appends each Field.
								}
							}
						}
					}

					// A column with zero length gets length 1. Flag "C" maps to CURRENCY, the text
					// flag to TEXT with the longest length, and any other flag is used verbatim as
					// the type name. A length above 255 makes any type MEMO: a text column whose
					// longest value is 300 becomes MEMO, while one of 12 becomes TEXT (12).
					for (lPos = 0L; lPos <= lCols - 1; lPos++)
					{
						strFld = FldArr[(int)lPos];
						SqlArr[(int)lPos] = Conversions.ToString(Interaction.IIf(Conversions.ToInteger(SqlArr[(int)lPos]) == 0, (object)"1", (object)SqlArr[(int)lPos]));
						string dataType;
						if (StringType.StrCmp(TypFlg[(int)lPos], "C", false) == 0)
						{
							dataType = "CURRENCY";
						}
						else if (StringType.StrCmp(TypFlg[(int)lPos], GlobModl.strGLOBAL_TEXTFLG, false) == 0)
						{
							dataType = "TEXT (" + Strings.Trim(SqlArr[(int)lPos]) + ")";
						}
						else
						{
							dataType = TypFlg[(int)lPos];
						}

						if (Conversions.ToInteger(SqlArr[(int)lPos]) > 255)
						{
							dataType = "MEMO";
						}

						strSql = Conversions.ToString(Operators.AddObject(strSql, Operators.AddObject(strFld + " " + dataType, Interaction.IIf(lPos == lCols - 1, "", ", "))));
					}
				}

				// The closing parenthesis ends either form of the statement.
				strSql += ")";
				try
				{
					OleDbCommand cmd = new OleDbCommand(strSql, cn);
					cmd.ExecuteNonQuery();
					cmd.Cancel();
				}
				catch (OleDbException ex24)
				{
					// If the provider rejects the statement, it is rebuilt once: tmpTbl gains an
					// underscore, strCRT_TAB follows it, and names shorter than 57 characters get
					// strGLOBAL_REPLACE_TEXT appended. bOleDbException records that this happened.
					// A second failure closes the connection and returns false.
					ProjectData.SetProjectError(ex24);
					try
					{
						GlobModl.bOleDbException = true;
						// tmpTbl keeps its new name, so every insert below targets the renamed
						// table.
						tmpTbl += "_";
						strSql = GlobModl.strCRT_TBL + tmpTbl + GlobModl.strCRT_TAB;
						for (lPos = 0L; lPos <= lCols - 1; lPos++)
						{
							strFld = Conversions.ToString(Operators.AddObject(FldArr[(int)lPos], Interaction.IIf(FldArr[(int)lPos].ToString().Length < 57, (object)GlobModl.strGLOBAL_REPLACE_TEXT, "")));
							SqlArr[(int)lPos] = Conversions.ToString(Interaction.IIf(Conversions.ToInteger(SqlArr[(int)lPos]) == 0, (object)"1", (object)SqlArr[(int)lPos]));
							string dataType;
							if (StringType.StrCmp(TypFlg[(int)lPos], "C", false) == 0)
							{
								dataType = "CURRENCY";
							}
							else if (StringType.StrCmp(TypFlg[(int)lPos], GlobModl.strGLOBAL_TEXTFLG, false) == 0)
							{
								dataType = "TEXT (" + Strings.Trim(SqlArr[(int)lPos]) + ")";
							}
							else
							{
								dataType = TypFlg[(int)lPos];
							}

							if (Conversions.ToInteger(SqlArr[(int)lPos]) > 255)
							{
								dataType = "MEMO";
							}

							strSql = Conversions.ToString(Operators.AddObject(strSql, Operators.AddObject(strFld + " " + dataType, Interaction.IIf(lPos == lCols - 1, ")", ","))));
						}
						OleDbCommand cmd = new OleDbCommand(strSql, cn);
						cmd.ExecuteNonQuery();
						cmd.Cancel();
					}
					catch (Exception ex26)
					{
						ProjectData.SetProjectError(ex26);
						cn.Close();
						MessageBox.Show(ex26.Message, GlobModl.strGLOBAL_WARNING);
						bRtn = false;
						ProjectData.ClearProjectError();
						return bRtn;
					}
					ProjectData.ClearProjectError();
				}
				catch (Exception ex28)
				{
					ProjectData.SetProjectError(ex28);
					cn.Close();
					MessageBox.Show(ex28.Message, GlobModl.strGLOBAL_NO_CREATE_TABLE_TITLE);
					bRtn = false;
					ProjectData.ClearProjectError();
					return bRtn;
				}
				#endregion // Create Table

				#region "Import Data"
				// For fixed-width input, the buffer is cut at each GlobModl.EOF_Marker and
				// carriage returns are removed. Each piece is then inserted as text with its
				// apostrophes doubled.
				if (!GlobModl.Delimited && !ODBC)
				{
					lPos = 1L;
					while (true)
					{
						lPos2 = Strings.InStr(Strings.Mid(Buff, (int)lPos), GlobModl.EOF_Marker, CompareMethod.Binary);
						if (lPos2 == 0L)
						{
							break;
						}

						if (lPos + 1L > i)
						{
							break;
						}

						strLine = Strings.Replace(Strings.Mid(Buff, (int)lPos, (int)(lPos2 - 1L)), Strings.Chr(13).ToString(), "", 1, -1, CompareMethod.Binary);
						iCharLen = Strings.Len(strLine);
						// A piece no longer than GlobModl.WordWdth is inserted whole; a longer
						// piece is sent in chunks of at most that width.
						if (iCharLen <= GlobModl.WordWdth)
						{
							strSql = GlobModl.strGLOBAL_INSERT_INTO + tmpTbl + GlobModl.strGLOBAL_MID_INSERT + Strings.Replace(strLine, "'", GlobModl.strGLOBAL_DOUBLE_SINGLE_QUOTES, 1, -1, CompareMethod.Binary) + GlobModl.strGLOBAL_END_INSERT;
							try
							{
								OleDbCommand cmd = new OleDbCommand(strSql, cn);
								cmd.ExecuteNonQuery();
								cmd.Cancel();
							}
							catch (Exception ex30)
							{
								ProjectData.SetProjectError(ex30);
								cn.Close();
								MessageBox.Show(ex30.Message, GlobModl.strGLOBAL_IMPORT_DATA_TITLE);
								bRtn = false;
								ProjectData.ClearProjectError();
								return bRtn;
							}
						}
						else
						{
							laPos = 1L;
							laPos2 = GlobModl.WordWdth;
							while (true)
							{
								if (laPos > iCharLen)
								{
									break;
								}

								laPos2 = GlobModl.WordWdth;
								// When a chunk would split a word, the cut moves back to the
								// chunk's last space, unless there is none or it falls before half
								// the width. With width 10 and "hello world again", the first ten
								// characters end in "l" and are followed by "d". The last space is
								// at 6, not below 5, so "hello " is inserted and the next chunk
								// starts at 7.
								if (StringType.StrCmp(Strings.Right(Strings.Mid(strLine, (int)laPos, (int)laPos2), 1), " ", false) != 0 && StringType.StrCmp(Strings.Mid(strLine, (int)(laPos + laPos2), 1), " ", false) != 0)
								{
									laPos2 = Strings.InStrRev(Strings.Mid(strLine, (int)laPos, (int)laPos2), " ", -1, CompareMethod.Binary);
									if (Conversion.Int(laPos2) == 0L | laPos2 < Conversion.Int(Math.Round(GlobModl.WordWdth / 2.0)))
									{
										laPos2 = GlobModl.WordWdth;
									}
								}
								strSql = GlobModl.strGLOBAL_INSERT_INTO + tmpTbl + GlobModl.strGLOBAL_INSERT_MID_BATCH + Strings.Replace(Strings.Mid(strLine, (int)laPos, (int)laPos2), "'", GlobModl.strGLOBAL_DOUBLE_SINGLE_QUOTES, 1, -1, CompareMethod.Binary) + GlobModl.strGLOBAL_END_INSERT;
								try
								{
									OleDbCommand cmd = new OleDbCommand(strSql, cn);
									cmd.ExecuteNonQuery();
									cmd.Cancel();
								}
								catch (Exception ex32)
								{
									ProjectData.SetProjectError(ex32);
									cn.Close();
									MessageBox.Show(ex32.Message, GlobModl.strGLOBAL_IMPORT_DATA_BATCH_TITLE);
									bRtn = false;
									ProjectData.ClearProjectError();
									return bRtn;
								}
								laPos += laPos2;
							}
						}
						lPos += lPos2;
					}
				}
				else if (!(lRows == 0L))
				{
					int tmpNumLine = Conversions.ToInteger(Interaction.IIf(GlobModl.allowHdr, (object)2, (object)1));
					for (iRow = tmpNumLine; iRow <= (int)lRows; iRow++)
					{
						strSql = GlobModl.strAC + tmpTbl + " values (";
						for (lPos = 1L; lPos <= lCols; lPos++)
						{
							// Values are peeled from the front of the row string. The marker sits
							// at position 1, and the search for the next one starts at 5 so it
							// passes the current one. The text between the two markers is the
							// value together with its trailing ", ".
							int tmpIdxStr = Strings.InStr(RowArr[iRow - 1], "$^´@%", CompareMethod.Binary);
							if (tmpIdxStr == 0)
							{
								break;
							}

							int tmpIdxStr2 = Strings.InStr(5, RowArr[iRow - 1], "$^´@%", CompareMethod.Binary);
							if (tmpIdxStr2 == 0)
							{
								tmpIdxStr2 = Strings.Len(RowArr[iRow - 1]) + 1;
							}

							// The value starts 5 characters after its marker, skipping it, and the
							// row string is then cut to begin at the next marker.
							strFldx = Strings.Mid(RowArr[iRow - 1], tmpIdxStr + 5, tmpIdxStr2 - tmpIdxStr - 5);
							RowArr[iRow - 1] = Strings.Mid(RowArr[iRow - 1], tmpIdxStr2);
							strSql += strFldx;
						}
						// The last two characters, the trailing ", ", are dropped before the
						// closing parenthesis.
						strSql = Strings.Mid(strSql, 1, Strings.Len(strSql) - 2) + ")";

						try
						{
							OleDbCommand cmd = new OleDbCommand(strSql, cn);
							cmd.ExecuteNonQuery();
							cmd.Cancel();
						}
						catch (Exception ex36)
						{
							// A failed insert closes the connection and returns false without a
							// message.
							ProjectData.SetProjectError(ex36);
							cn.Close();
							bRtn = false;
							ProjectData.ClearProjectError();
							return bRtn;
						}
					}
				}
				cn.Close();
			}
			catch (Exception ex38)
			{
				ProjectData.SetProjectError(ex38);
				MessageBox.Show(ex38.Message, "Error");
				bRtn = false;
				ProjectData.ClearProjectError();
				return bRtn;
			}
			#endregion // Import Data

			bRtn = true;
			return bRtn;
		}
	}
}
