// Stand-in for SystemXML.exe, the ODBC export helper that the console (Module1 Main) and the desktop
// program (frmOpenDB) run hidden, absent here. Over System.Data.Odbc (unixODBC and a Debian ODBC
// driver). Arguments as the callers build them: <DSN> <user> <password> <table> <SQL> <folder>,
// spaces sent as "$@!" ("*" in the folder), an empty value as "_$empty$_". The SQL, or else all of
// the table, is written to <folder>/TEMP.csv: a line of column names, then one line per row,
// each value followed by "^|^", lines ending CR LF, as Txt2Mdb(ODBC) reads it. On failure no
// TEMP.csv is written (the callers' sign of wrong ODBC info) and the exit code is 1.
using System;
using System.Data.Odbc;
using System.IO;
using System.Text;

static class Program
{
    static string Arg(string a) => a == "_$empty$_" ? "" : a.Replace("$@!", " ");

    static int Main(string[] args)
    {
        try
        {
            string dsn = Arg(args[0]), user = Arg(args[1]), pwd = Arg(args[2]), table = Arg(args[3]), sql = Arg(args[4]);
            string folder = args[5].Replace("*", " ");
            using var cn = new OdbcConnection("DSN=" + dsn + (user == "" ? "" : ";UID=" + user) + (pwd == "" ? "" : ";PWD=" + pwd));
            cn.Open();
            if (sql == "") sql = "SELECT * FROM " + new OdbcCommandBuilder().QuoteIdentifier(table, cn);
            using var r = new OdbcCommand(sql, cn).ExecuteReader();
            var csv = new StringBuilder();
            for (int i = 0; i < r.FieldCount; i++) csv.Append(r.GetName(i)).Append("^|^");
            csv.Append("\r\n");
            while (r.Read())
            {
                for (int i = 0; i < r.FieldCount; i++)
                    csv.Append(r.IsDBNull(i) ? "" : Convert.ToString(r.GetValue(i)).Replace("\r", " ").Replace("\n", " ")).Append("^|^");
                csv.Append("\r\n");
            }
            File.WriteAllText(Path.Combine(folder, "TEMP.csv"), csv.ToString());
            return 0;
        }
        catch (Exception ex)
        {
            Console.Error.WriteLine(ex.Message);
            return 1;
        }
    }
}
