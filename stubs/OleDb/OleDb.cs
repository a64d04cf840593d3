// Stand-in for System.Data.OleDb (Windows OLE DB and its providers, absent under Mono), compiled into
// the desktop program, with only the members it calls. Providers: Jet/ACE on a database file = a SQLite
// file (Mono.Data.Sqlite; a zero-byte file is an empty database); Jet/ACE with Extended Properties
// "Excel …" = the workbook read with ExcelDataReader into an in-memory SQLite database, one table "Name$"
// per sheet ("hdr=no" gives F1…Fn); SQLOLEDB and MSDAORA = the SQLite file named by Data Source, with the
// server's catalog views (ServerCatalog.cs); MySqlProv = MySQL/MariaDB through MySqlConnector, Location
// being the host and Data Source the database. Internal, as the console's are Friend: whatever references
// this program sees only System.Data's OleDb.
using System.Collections.Generic;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using ExcelDataReader;
using Mono.Data.Sqlite;
using MySqlConnector;

namespace System.Data.OleDb
{
    internal sealed class OleDbSchemaGuid
    {
        public static readonly Guid Tables = new Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d");
    }

    internal sealed class OleDbException : DbException
    {
        internal OleDbException(string message, Exception inner = null) : base(message, inner) { }

        internal static T Wrap<T>(Func<T> call)
        {
            try { return call(); }
            catch (DbException e) when (!(e is OleDbException)) { throw new OleDbException(e.Message, e); }
        }
    }

    internal sealed class OleDbConnection : IDisposable
    {
        internal DbConnection Inner;
        private readonly string connectionString;
        private string file;

        static OleDbConnection()
        {
            SqliteFunction.RegisterFunction(typeof(TextDate));
            SqliteFunction.RegisterFunction(typeof(ServerCatalog.ToDate));
        }

        public OleDbConnection(string connectionString) => this.connectionString = connectionString;

        public string ServerVersion => Inner.ServerVersion;

        public void Open() => OleDbException.Wrap(() =>
        {
            var b = new DbConnectionStringBuilder { ConnectionString = connectionString };
            string Key(string k) => b.TryGetValue(k, out var v) ? Convert.ToString(v).Trim() : "";
            string provider = Key("Provider").ToUpperInvariant(), props = Key("Extended Properties");
            file = Key("Data Source");
            if (provider.StartsWith("MYSQLPROV"))
                Inner = new MySqlConnection(new MySqlConnectionStringBuilder { Server = Key("Location"), Database = file, UserID = Key("User ID"), Password = Key("Password") }.ConnectionString);
            else
            {
                // A server refuses a logon without a user name unless Windows authentication is asked for.
                if ((provider.StartsWith("MSDAORA") || provider.StartsWith("SQLOLEDB")) && Key("User ID") == "" && Key("Integrated Security") == "")
                    throw new OleDbException(provider.StartsWith("MSDAORA") ? "ORA-01017: invalid username/password; logon denied" : "Login failed for user ''.");
                // A name the program's file functions wrote with a backslash (TempDir + "TEMP_XLS.accdb") is
                // used as it stands; other Windows paths get this system's separator.
                if (!File.Exists(file)) file = file.Replace('\\', Path.DirectorySeparatorChar);
                if (!File.Exists(file)) throw new OleDbException("Could not find file '" + file + "'.");
                bool excel = props.IndexOf("Excel", StringComparison.OrdinalIgnoreCase) >= 0;
                Inner = new SqliteConnection("Data Source=" + (excel ? ":memory:" : file));
                Inner.Open();
                if (excel) LoadWorkbook(!Regex.IsMatch(props, @"hdr\s*=\s*no", RegexOptions.IgnoreCase));
                // Opening a file that is no database fails here, as Jet's Open would.
                else Run("select count(*) from sqlite_master").ExecuteScalar();
                if (provider.StartsWith("MSDAORA") || provider.StartsWith("SQLOLEDB")) ServerCatalog.Create(this, Key("User ID").ToUpperInvariant());
            }
            if (Inner.State != ConnectionState.Open) Inner.Open();
            return 0;
        });

        public void Close() => Inner?.Close();

        public void Dispose() => Close();

        internal DbCommand Run(string sql, params object[] values)
        {
            var c = Inner.CreateCommand();
            c.CommandText = sql;
            foreach (var v in values)
            {
                var p = c.CreateParameter();
                p.Value = v ?? DBNull.Value;
                c.Parameters.Add(p);
            }
            return c;
        }

        // Each sheet becomes table "Name$" ('Name$' when the name holds other than letters, digits and _),
        // its columns typed as Jet types them: Double, Date or YesNo when every value is one, else Text.
        private void LoadWorkbook(bool hdr)
        {
            var sheets = new List<(string, List<object[]>, int)>();
            try
            {
                using (var s = File.OpenRead(file))
                using (var x = ExcelReaderFactory.CreateReader(s))
                    do
                    {
                        var rows = new List<object[]>();
                        while (x.Read()) rows.Add(Enumerable.Range(0, x.FieldCount).Select(x.GetValue).ToArray());
                        sheets.Add((x.Name, rows, Math.Max(1, x.FieldCount)));
                    } while (x.NextResult());
            }
            catch (Exception e) { throw new OleDbException("External table is not in the expected format.", e); }
            foreach (var (sheet, rows, width) in sheets)
            {
                string table = Regex.IsMatch(sheet, @"\W") ? "'" + sheet + "$'" : sheet + "$";
                var head = hdr && rows.Count > 0 ? rows[0] : new object[0];
                var data = rows.Skip(head.Length > 0 ? 1 : 0).ToList();
                var columns = Enumerable.Range(0, width).Select(i =>
                {
                    var values = data.Select(r => i < r.Length ? r[i] : null).Where(v => v != null).ToList();
                    string type = values.Count == 0 ? "Text" : values.All(v => v is double) ? "Double" : values.All(v => v is DateTime) ? "Date" : values.All(v => v is bool) ? "YesNo" : "Text";
                    string name = i < head.Length && Convert.ToString(head[i]) != "" ? Convert.ToString(head[i]) : "F" + (i + 1);
                    return "[" + name + "] " + type;
                }).ToList();
                Run("create table [" + table + "] (" + string.Join(", ", columns) + ")").ExecuteNonQuery();
                using (var t = Inner.BeginTransaction())
                {
                    foreach (var r in data)
                        Run("insert into [" + table + "] values (" + string.Join(", ", columns.Select(_ => "?")) + ")",
                            Enumerable.Range(0, width).Select(i => i >= r.Length || r[i] == null ? null : columns[i].EndsWith("Text") ? Convert.ToString(r[i]) : r[i]).ToArray()).ExecuteNonQuery();
                    t.Commit();
                }
            }
        }

        // The Tables rowset, sorted by type and name, with the columns the program reads.
        public DataTable GetOleDbSchemaTable(Guid schema, object[] restrictions)
        {
            var result = new DataTable("Tables");
            foreach (var c in "TABLE_CATALOG TABLE_SCHEMA TABLE_NAME TABLE_TYPE TABLE_GUID DESCRIPTION TABLE_PROPID DATE_CREATED DATE_MODIFIED".Split(' '))
                result.Columns.Add(c, c.StartsWith("DATE") ? typeof(DateTime) : typeof(string));
            using (var r = OleDbException.Wrap(() => Run("select upper(type), name from main.sqlite_master where type in ('table', 'view') and name not like 'sqlite%' order by 1, name collate nocase").ExecuteReader()))
                while (r.Read())
                    if (restrictions == null || restrictions[3] == null || Equals(restrictions[3], r.GetString(0)))
                        result.Rows.Add(null, null, r.GetString(1), r.GetString(0), null, null, null, File.GetCreationTime(file), File.GetLastWriteTime(file));
            return result;
        }
    }

    // text_date(value): a date written as text, in this machine's date format, as SQLite dates are stored.
    [SqliteFunction(Name = "text_date", Arguments = 1, FuncType = FunctionType.Scalar)]
    internal sealed class TextDate : SqliteFunction
    {
        public override object Invoke(object[] args) => args[0] is string s && DateTime.TryParse(s, out var d) ? d.ToString("yyyy-MM-dd HH:mm:ss") : args[0];
    }

    internal sealed class OleDbParameter
    {
        public object Value { get; set; }
    }

    internal sealed class OleDbParameterCollection
    {
        internal readonly List<OleDbParameter> Items = new List<OleDbParameter>();

        // OLE DB binds "?" markers by position; the name is not used. Each execution binds the
        // parameters' values as they are then.
        public OleDbParameter AddWithValue(string parameterName, object value)
        {
            var parameter = new OleDbParameter { Value = value };
            Items.Add(parameter);
            return parameter;
        }
    }

    internal sealed class OleDbCommand : IDisposable
    {
        private readonly string commandText;
        internal readonly OleDbConnection Connection;

        public OleDbCommand(string cmdText, OleDbConnection connection)
        {
            commandText = cmdText;
            Connection = connection;
        }

        public CommandType CommandType { get; set; }

        public OleDbParameterCollection Parameters { get; } = new OleDbParameterCollection();

        public int ExecuteNonQuery() => OleDbException.Wrap(() =>
        {
            var command = Inner();
            int count = command?.ExecuteNonQuery() ?? 0;
            // Jet and the servers store a date given as text as a date; SQLite keeps the text, which
            // Mono.Data.Sqlite then cannot read back, so the row just inserted gets its dates converted.
            var insert = Regex.Match(command?.CommandText ?? "", @"^\s*insert\s+into\s+(?:\[([^\]]+)\]|([^\s(]+))", RegexOptions.IgnoreCase);
            if (insert.Success && Connection.Inner is SqliteConnection)
            {
                string table = insert.Groups[1].Success ? insert.Groups[1].Value : insert.Groups[2].Value;
                var dates = new List<string>();
                using (var r = Connection.Run("select name from pragma_table_info(?) where type like '%date%' or type like '%time%'", table).ExecuteReader())
                    while (r.Read()) dates.Add("[" + r.GetString(0) + "] = text_date([" + r.GetString(0) + "])");
                if (dates.Count > 0) Connection.Run("update [" + table + "] set " + string.Join(", ", dates) + " where rowid = last_insert_rowid()").ExecuteNonQuery();
            }
            return count;
        });

        public OleDbDataReader ExecuteReader() => new OleDbDataReader(Execute());

        internal DbDataReader Execute() => OleDbException.Wrap(() => Inner().ExecuteReader());

        public void Cancel() { }

        public void Dispose() { }

        // SQLite knows neither COMMIT outside a transaction (each statement commits itself), nor
        // CREATE OR REPLACE VIEW and ALTER VIEW, nor DEFERRABLE as a column name.
        private DbCommand Inner()
        {
            string sql = commandText;
            if (Connection.Inner is SqliteConnection)
            {
                if (sql.Trim().Equals("COMMIT", StringComparison.OrdinalIgnoreCase)) return null;
                sql = Regex.Replace(sql, @"^\s*(create\s+or\s+replace|alter)\s+view\s+(\S+)", "drop view if exists $2; create view $2", RegexOptions.IgnoreCase);
                sql = Regex.Replace(sql, @"\.DEFERRABLE\b", ".\"DEFERRABLE\"", RegexOptions.IgnoreCase);
            }
            return Connection.Run(sql, Parameters.Items.Select(p => p.Value).ToArray());
        }
    }

    internal sealed class OleDbDataAdapter : DataAdapter
    {
        public OleDbCommand SelectCommand { get; set; }

        // Opens a closed connection for the fill and closes it again, as a DbDataAdapter does.
        public override int Fill(DataSet dataSet)
        {
            var connection = SelectCommand.Connection;
            bool closed = connection.Inner == null || connection.Inner.State != ConnectionState.Open;
            if (closed) connection.Open();
            try
            {
                using (var reader = SelectCommand.Execute())
                    return OleDbException.Wrap(() => Fill(dataSet, "Table", reader, 0, 0));
            }
            finally
            {
                if (closed) connection.Close();
            }
        }
    }

    internal sealed class OleDbDataReader
    {
        private readonly DbDataReader r;

        internal OleDbDataReader(DbDataReader reader) => r = reader;

        public int FieldCount => r.FieldCount;
        public bool Read() => r.Read();
        public void Close() => r.Close();
        public DataTable GetSchemaTable() => r.GetSchemaTable();
        public bool IsDBNull(int i) => r.IsDBNull(i);
        public string GetDataTypeName(int i) => r.GetDataTypeName(i);
        public object GetValue(int i) => r.GetValue(i);
        public bool GetBoolean(int i) => r.GetBoolean(i);
        public byte GetByte(int i) => r.GetByte(i);
        public DateTime GetDateTime(int i) => r.GetDateTime(i);
        public decimal GetDecimal(int i) => r.GetDecimal(i);
        public double GetDouble(int i) => r.GetDouble(i);
        public Guid GetGuid(int i) => r.GetGuid(i);
        public TimeSpan GetTimeSpan(int i) => (TimeSpan)r.GetValue(i);
    }
}
