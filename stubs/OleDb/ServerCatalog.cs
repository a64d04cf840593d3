// Part of the System.Data.OleDb stand-in (OleDb.cs): the Oracle (MSDAORA) and SQL Server (SQLOLEDB)
// catalog that the desktop program queries, as TEMP views over the SQLite file's own schema, made on each
// open, owned by the connection's user. A catalog object the file holds itself is used instead: SQLite
// has no synonyms or stored procedures, so such a file keeps them in tables all_synonyms and all_source; a
// synonym is opened through a temp view of its name over its table.
// Also Oracle's to_date.
using System.Globalization;
using System.Linq;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    internal static class ServerCatalog
    {
        private const string Base = "upper(trim(substr(p.type, 1, instr(p.type || '(', '(') - 1)))";
        private const string Size = "cast(substr(p.type, instr(p.type, '(') + 1) as integer)";

        /// <summary>
        /// Unlike the Oracle dictionary, constraint names here are built from the table and not
        /// read from the schema: PK_&lt;TABLE&gt;, FK_&lt;TABLE&gt;_&lt;id&gt; with id 0 for the
        /// first foreign key, and NN_&lt;TABLE&gt;_&lt;COLUMN&gt;. Every object's owner is the name
        /// passed to Create, and each view carries only some of the server's columns.
        /// </summary>
        private static readonly string[,] Views =
        {
            { "all_synonyms", "select '' OWNER, '' SYNONYM_NAME, '' TABLE_OWNER, '' TABLE_NAME, '' DB_LINK where 0" },
            { "all_source", "select '' OWNER, '' NAME, '' TYPE, 0 LINE, '' TEXT where 0" },
            { "all_tables", "select '{0}' OWNER, upper(name) TABLE_NAME from main.sqlite_master where type = 'table' and name not like 'sqlite%' and lower(name) not in ({1})" },
            { "all_views", "select '{0}' OWNER, upper(name) VIEW_NAME, length(sql) TEXT_LENGTH, substr(sql, instr(upper(sql), ' AS ') + 4) TEXT from main.sqlite_master where type = 'view'" },
            { "user_triggers", "select upper(name) TRIGGER_NAME, case when instr(upper(sql), ' BEFORE ') then 'BEFORE EACH ROW' when instr(upper(sql), ' INSTEAD OF ') then 'INSTEAD OF' else 'AFTER EACH ROW' end TRIGGER_TYPE, " +
                "case when instr(upper(sql), ' INSERT ') then 'INSERT' when instr(upper(sql), ' UPDATE ') then 'UPDATE' else 'DELETE' end TRIGGERING_EVENT, '{0}' TABLE_OWNER, 'TABLE' BASE_OBJECT_TYPE, upper(tbl_name) TABLE_NAME, " +
                "'REFERENCING NEW AS NEW OLD AS OLD' REFERENCING_NAMES, 'ENABLED' STATUS, substr(sql, 16, instr(upper(sql), 'BEGIN') - 16) DESCRIPTION, 'PL/SQL' ACTION_TYPE, substr(sql, instr(upper(sql), 'BEGIN')) TRIGGER_BODY from main.sqlite_master where type = 'trigger'" },
            { "user_tab_columns", "select upper(m.name) TABLE_NAME, upper(p.name) COLUMN_NAME, " + Base + " DATA_TYPE, " + Size + " DATA_LENGTH, case p.\"notnull\" when 0 then 'Y' else 'N' end NULLABLE, " +
                "p.cid + 1 COLUMN_ID, p.dflt_value DATA_DEFAULT from main.sqlite_master m, pragma_table_info(m.name) p where m.type in ('table', 'view')" },
            { "user_constraints", "select '{0}' OWNER, 'PK_' || upper(m.name) CONSTRAINT_NAME, 'P' CONSTRAINT_TYPE, upper(m.name) TABLE_NAME, null SEARCH_CONDITION, null R_CONSTRAINT_NAME, null DELETE_RULE, 'ENABLED' STATUS, 'NOT DEFERRABLE' \"DEFERRABLE\", null LAST_CHANGE " +
                "from main.sqlite_master m where m.type = 'table' and exists (select 1 from pragma_table_info(m.name) where pk > 0) " +
                "union all select '{0}', 'FK_' || upper(m.name) || '_' || f.id, 'R', upper(m.name), null, 'PK_' || upper(f.\"table\"), f.on_delete, 'ENABLED', 'NOT DEFERRABLE', null from main.sqlite_master m, pragma_foreign_key_list(m.name) f where m.type = 'table' and f.seq = 0 " +
                "union all select '{0}', upper(i.name), 'U', upper(m.name), null, null, null, 'ENABLED', 'NOT DEFERRABLE', null from main.sqlite_master m, pragma_index_list(m.name) i where m.type = 'table' and i.origin = 'u' " +
                "union all select '{0}', 'NN_' || upper(m.name) || '_' || upper(p.name), 'C', upper(m.name), '\"' || upper(p.name) || '\" IS NOT NULL', null, null, 'ENABLED', 'NOT DEFERRABLE', null from main.sqlite_master m, pragma_table_info(m.name) p where m.type = 'table' and p.\"notnull\"" },
            { "user_cons_columns", "select 'PK_' || upper(m.name) CONSTRAINT_NAME, upper(m.name) TABLE_NAME, upper(p.name) COLUMN_NAME, p.pk POSITION from main.sqlite_master m, pragma_table_info(m.name) p where m.type = 'table' and p.pk > 0 " +
                "union all select 'FK_' || upper(m.name) || '_' || f.id, upper(m.name), upper(f.\"from\"), f.seq + 1 from main.sqlite_master m, pragma_foreign_key_list(m.name) f where m.type = 'table' " +
                "union all select upper(i.name), upper(m.name), upper(c.name), c.seqno + 1 from main.sqlite_master m, pragma_index_list(m.name) i, pragma_index_info(i.name) c where m.type = 'table' and i.origin = 'u' " +
                "union all select 'NN_' || upper(m.name) || '_' || upper(p.name), upper(m.name), upper(p.name), null from main.sqlite_master m, pragma_table_info(m.name) p where m.type = 'table' and p.\"notnull\"" },
            { "user_indexes", "select upper(i.name) INDEX_NAME, upper(m.name) TABLE_NAME, '{0}' TABLE_OWNER, 'NORMAL' INDEX_TYPE, case i.\"unique\" when 1 then 'UNIQUE' else 'NONUNIQUE' end UNIQUENESS, 'DISABLED' COMPRESSION, 'VALID' STATUS " +
                "from main.sqlite_master m, pragma_index_list(m.name) i where m.type = 'table'" },
            { "user_ind_columns", "select upper(i.name) INDEX_NAME, upper(m.name) TABLE_NAME, upper(c.name) COLUMN_NAME, c.seqno + 1 COLUMN_POSITION, case c.\"desc\" when 1 then 'DESC' else 'ASC' end DESCEND " +
                "from main.sqlite_master m, pragma_index_list(m.name) i, pragma_index_xinfo(i.name) c where m.type = 'table' and c.key = 1" },
            { "sysobjects", "select name, rowid id, case type when 'table' then 'U' else 'V' end type from main.sqlite_master where type in ('table', 'view') and name not like 'sqlite%' and lower(name) not in ({1})" },
            { "syscomments", "select rowid id, sql text from main.sqlite_master where type = 'view'" },
            { "systypes", "select column1 name, column2 xtype, column2 xusertype from (values ('bigint', 127), ('binary', 173), ('bit', 104), ('char', 175), ('date', 40), ('datetime', 61), ('decimal', 106), ('float', 62), ('image', 34), ('int', 56), ('money', 60), " +
                "('nchar', 239), ('ntext', 99), ('numeric', 108), ('nvarchar', 231), ('real', 59), ('smallint', 52), ('text', 35), ('time', 41), ('tinyint', 48), ('uniqueidentifier', 36), ('varbinary', 165), ('varchar', 167))" },
            { "syscolumns", "select m.rowid id, p.cid + 1 colid, p.name name, coalesce((select xtype from systypes where upper(name) = " + Base + "), 167) xtype, " + Size + " length, " + Size + " prec, 0 scale, 1 - p.\"notnull\" isnullable, " +
                "0 cdefault, 0 domain, p.cid offset, 0 status, 0 iscomputed from main.sqlite_master m, pragma_table_info(m.name) p where m.type in ('table', 'view')" },
        };

        internal static void Create(OleDbConnection connection, string owner)
        {
            var names = Enumerable.Range(0, Views.GetLength(0)).Select(i => Views[i, 0]).ToList();
            string list = string.Join(", ", names.Select(n => "'" + n + "'"));
            // Whether the file holds no object of that name itself.
            bool Absent(string name) => Convert.ToInt64(connection.Run("select count(*) from main.sqlite_master where lower(name) = lower(?)", name).ExecuteScalar()) == 0;
            for (int i = 0; i < names.Count; i++)
                if (Absent(names[i]))
                    connection.Run("create temp view " + names[i] + " as " + string.Format(Views[i, 1], owner.Replace("'", "''"), list)).ExecuteNonQuery();
            // The server resolves a synonym of the user's, or a public one, to its table: here a view of that name.
            var synonyms = new System.Collections.Generic.List<string[]>();
            using (var r = connection.Run("select SYNONYM_NAME, TABLE_NAME from all_synonyms where OWNER in (?, 'PUBLIC') and DB_LINK is null", owner).ExecuteReader())
                while (r.Read()) synonyms.Add(new[] { Convert.ToString(r[0]), Convert.ToString(r[1]) });
            foreach (string[] s in synonyms)
                if (Absent(s[0]))
                    connection.Run("create temp view [" + s[0] + "] as select * from main.[" + s[1] + "]").ExecuteNonQuery();
        }

        // to_date(text, format) with an Oracle format (mm/dd/yyyy HH24:MI:SS), stored as SQLite dates are.
        [SqliteFunction(Name = "to_date", Arguments = 2, FuncType = FunctionType.Scalar)]
        internal sealed class ToDate : SqliteFunction
        {
            /// <summary>
            /// Unlike Oracle's to_date, which returns a DATE and accepts many more format elements,
            /// this translates only HH24, MI, SS, MM, DD and YYYY and returns text. For example,
            /// "01/15/2024 15:04:05" with "mm/dd/yyyy hh24:mi:ss" becomes the pattern M/d/yyyy
            /// H:m:s and gives "2024-01-15 15:04:05".
            /// </summary>
            public override object Invoke(object[] args) => DateTime.ParseExact(Convert.ToString(args[0]).Trim(),
                Convert.ToString(args[1]).ToUpperInvariant().Replace("HH24", "H").Replace("MI", "m").Replace("SS", "s").Replace("MM", "M").Replace("DD", "d").Replace("YYYY", "yyyy"),
                CultureInfo.InvariantCulture).ToString("yyyy-MM-dd HH:mm:ss");
        }
    }
}
