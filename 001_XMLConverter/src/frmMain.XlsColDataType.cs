/*
 * Turns a column type name into a small integer category code. Names are grouped into integer,
 * text, date, binary, decimal/float, currency, time, time-zone timestamp, time-zone time and
 * boolean families. The lookup ignores case but otherwise needs an exact match. Any name not
 * listed falls through to the same code as the decimal/float group. It reads no form state, so it
 * can be called at any point and in any order.
 */
using System.Data.OleDb;
using Microsoft.VisualBasic;
namespace XMLConverter
{   
    public partial class frmMain
    {
        /// <summary>
        /// Returns one of 0 to 9. Every listed name sets exactly one code and then breaks, so no
        /// case falls into the next one.
        /// </summary>
        public int XlsColDataType(string ColType)
        {
            // This starting value is also the result when no case matches, for example an empty
            // string, "VARCHAR(50)" or " INT" with a space, since nothing is trimmed or parsed.
            int XlsColDataType = 4;
            // Upper-casing first makes "varchar", "VarChar" and "VARCHAR" all reach the same case,
            // so the labels only need to be written in capitals.
            switch (Strings.UCase(ColType))
            {
                // Exact matching keeps sized names apart: "NUMBER20" lands here and gives 0, while
                // plain "NUMBER" gives 4 further down.
                case "BIGINT":
                case "NUMBER20":
                case "INT64":
                case "INT":
                case "INTEGER":
                case "SHORT":
                case "SMALLINT":
                case "BYTE":
                case "TINYINT":
                    XlsColDataType = 0;

                    break;
                // "LONG" is in this text group and gives 1, not the integer code. "GUID", "JSON"
                // and "XML" also count as text here.
                case "CHAR":
                case "NCHAR":
                case "NVARCHAR":
                case "NVARCHAR2":
                case "VARCHAR":
                case "VARCHAR2":
                case "TEXT":
                case "CLOB":
                case "NTEXT":
                case "LONG":
                case "LIST":
                case "WCHAR":
                case "STRING":
                case "JSON":
                case "XML":
                case "GUID":
                    XlsColDataType = 1;

                    break;
                // "TIMESTAMP" and "DATETIMEOFFSET" give 2, while the time-zone timestamp names
                // further down give 7.
                case "DATE":
                case "DATETIMEOFFSET":
                case "DATETIME":
                case "TIMESTAMP":
                    XlsColDataType = 2;

                    break;
                // The boolean names give the highest code, 9, even though their case comes before
                // the binary and numeric groups.
                case "BIT":
                case "BOOL":
                case "BOOLEAN":
                    XlsColDataType = 9;

                    break;
                // Only the sizes 2 through 20 are listed here. "NUMBEROFBYTES1" is in the next
                // group, which gives the same code.
                case "NUMBEROFBYTES10":
                case "NUMBEROFBYTES11":
                case "NUMBEROFBYTES12":
                case "NUMBEROFBYTES13":
                case "NUMBEROFBYTES14":
                case "NUMBEROFBYTES15":
                case "NUMBEROFBYTES16":
                case "NUMBEROFBYTES17":
                case "NUMBEROFBYTES18":
                case "NUMBEROFBYTES19":
                case "NUMBEROFBYTES20":
                case "NUMBEROFBYTES2":
                case "NUMBEROFBYTES3":
                case "NUMBEROFBYTES4":
                case "NUMBEROFBYTES5":
                case "NUMBEROFBYTES6":
                case "NUMBEROFBYTES7":
                case "NUMBEROFBYTES8":
                case "NUMBEROFBYTES9":
                case "BINARY":
                case "NBINARY":
                case "NVARBINARY":
                case "VARBINARY":
                    XlsColDataType = 3;

                    break;
                // This gives the same 3 as the group above, so moving a name between these two
                // groups changes nothing.
                case "BFILE":
                case "BLOB":
                case "BYTEA":
                case "IMAGE":
                case "NUMBEROFBYTES1":
                case "RAW":
                    XlsColDataType = 3;

                    break;
                // This code equals the starting value, so removing a name from this list would not
                // change its result. Removing a name from any other group would turn its result
                // into 4.
                case "FIXED":
                case "NUMBER":
                case "NUMBER128":
                case "NUMBER16":
                case "NUMBER32":
                case "NUMBER5":
                case "NUMBER64":
                case "NUMBERSIZE1":
                case "NUMBERSIZE10":
                case "NUMBERSIZE11":
                case "NUMBERSIZE12":
                case "NUMBERSIZE13":
                case "NUMBERSIZE14":
                case "NUMBERSIZE15":
                case "NUMBERSIZE16":
                case "NUMBERSIZE17":
                case "NUMBERSIZE18":
                case "NUMBERSIZE19":
                case "NUMBERSIZE2":
                case "NUMBERSIZE20":
                case "NUMBERSIZE21":
                case "NUMBERSIZE22":
                case "NUMBERSIZE23":
                case "NUMBERSIZE24":
                case "NUMBERSIZE25":
                case "NUMBERSIZE26":
                case "NUMBERSIZE27":
                case "NUMBERSIZE28":
                case "NUMBERSIZE29":
                case "NUMBERSIZE3":
                case "NUMBERSIZE30":
                case "NUMBERSIZE31":
                case "NUMBERSIZE32":
                case "NUMBERSIZE33":
                case "NUMBERSIZE34":
                case "NUMBERSIZE35":
                case "NUMBERSIZE36":
                case "NUMBERSIZE37":
                case "NUMBERSIZE38":
                case "NUMBERSIZE4":
                case "NUMBERSIZE5":
                case "NUMBERSIZE6":
                case "NUMBERSIZE7":
                case "NUMBERSIZE8":
                case "NUMBERSIZE9":
                case "DEC":
                case "DECIMAL":
                case "REAL":
                case "NUMERIC":
                case "SINGLE":
                case "DOUBLE":
                case "FLOAT":
                case "FLOAT10":
                case "FLOAT11":
                case "FLOAT12":
                case "FLOAT13":
                case "FLOAT14":
                case "FLOAT15":
                case "FLOAT16":
                case "FLOAT17":
                case "FLOAT18":
                case "FLOAT19":
                case "FLOAT2":
                case "FLOAT20":
                case "FLOAT21":
                case "FLOAT22":
                case "FLOAT23":
                case "FLOAT24":
                case "FLOAT25":
                case "FLOAT26":
                case "FLOAT27":
                case "FLOAT28":
                case "FLOAT29":
                case "FLOAT3":
                case "FLOAT30":
                case "FLOAT31":
                case "FLOAT32":
                case "FLOAT33":
                case "FLOAT34":
                case "FLOAT35":
                case "FLOAT36":
                case "FLOAT37":
                case "FLOAT38":
                case "FLOAT4":
                case "FLOAT5":
                case "FLOAT6":
                case "FLOAT7":
                case "FLOAT8":
                case "FLOAT9":
                    XlsColDataType = 4;

                    break;
                // The money types get their own code, 5, instead of sharing the decimal code 4.
                case "CURRENCY":
                case "MONEY":
                case "SMALLMONEY":
                    XlsColDataType = 5;

                    break;
                // Only the bare name "TIME" matches here. "TIMEWITHTIMEZONE" and "TTZ" go to 8,
                // and "TIMESTAMP" goes to 2.
                case "TIME":
                    XlsColDataType = 6;

                    break;
                // These four names give 7. "TIMESTAMP" without a time zone is handled in the date
                // group instead.
                case "TIMESTAMPLOCAL9T":
                case "TIMESTAMPWITHLOCALTIMEZONE":
                case "TIMESTAMPWITHTIMEZONE":
                case "TSTZ":
                    XlsColDataType = 7;

                    break;
                case "TIMEWITHTIMEZONE":
                case "TTZ":
                    XlsColDataType = 8;

                    break;
            }
            // The result is always one of the codes assigned above, or the starting 4.
            return XlsColDataType;
        }
        
    }
}
