// Stand-in for DAO (the Microsoft DAO 3.6 object library, COM): the engine, its workspace and the
// database, over SQLite through Mono.Data.Sqlite. Each database is one SQLite file under the name
// the program opens. Only the members the program calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using Mono.Data.Sqlite;

namespace DAO
{
    public enum DataTypeEnum { dbBoolean = 1, dbInteger = 3, dbLong = 4, dbSingle = 6, dbDouble = 7, dbText = 10, dbMemo = 12 }
    public enum RecordsetTypeEnum { dbOpenTable = 1, dbOpenDynaset = 2, dbOpenSnapshot = 4 }
    public enum UpdateTypeEnum { dbUpdateRegular = 1 }
    public enum EditModeEnum { dbEditNone = 0, dbEditInProgress = 1, dbEditAdd = 2 }
    public enum DatabaseTypeEnum { dbVersion30 = 32 }
    public enum FieldAttributeEnum { dbAutoIncrField = 16 }

    // Errors reach Visual Basic as COM errors with the engine's numbers (Err.Number = 3078 ...).
    static class DaoErr
    {
        internal static Exception E(int n, string msg) => new COMException(msg, unchecked((int)0x800A0000) | n);

        internal static Exception Map(SqliteException e)
        {
            string m = e.Message;
            int n = m.Contains("no such table") ? 3078 : m.Contains("no such column") ? 3061
                : m.Contains("already exists") ? 3010 : m.Contains("duplicate column") ? 3191
                : m.Contains("no such function") ? 3085 : m.Contains("UNIQUE constraint") ? 3022
                : m.Contains("NOT NULL constraint") ? 3314 : m.Contains("not a database") ? 3343
                : m.Contains("syntax error") || m.Contains("incomplete input") ? 3075 : 3000;
            return E(n, m.Replace("SQLite error", "").Trim());
        }

        internal static bool Given(object o) => o != null && !(o is Missing);
    }

    public class DBEngine
    {
        public Workspaces Workspaces { get; } = new Workspaces();
    }

    public class Workspaces : IEnumerable
    {
        readonly List<Workspace> list = new List<Workspace> { new Workspace() };
        public Workspace this[object Item]
        {
            get
            {
                int i = Convert.ToInt32(Item);
                if (i < 0 || i >= list.Count) throw DaoErr.E(3265, "Item not found in this collection.");
                return list[i];
            }
        }
        public int Count => list.Count;
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class Workspace
    {
        public Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null)
        {
            string path = Database.Resolve(Name);
            if (!File.Exists(path)) throw DaoErr.E(3024, "Could not find file '" + Name + "'.");
            return new Database(path);
        }

        public Database CreateDatabase(string Name, string Connect, object Option = null)
        {
            string path = Database.Resolve(Name);
            if (File.Exists(path)) throw DaoErr.E(3204, "Database already exists.");
            return new Database(path);
        }

        // The one workspace is the engine's default (Workspaces(0)), and the engine ignores closing
        // it: the databases opened through it stay open until they are closed themselves.
        public void Close() { }
    }

    public class Database
    {
        SqliteConnection cn;
        public string Name { get; }

        static Database() => JetSql.Register();

        internal Database(string path)
        {
            Name = path;
            cn = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path }.ConnectionString);
            cn.Open();
            try { Exec("PRAGMA synchronous=OFF; PRAGMA journal_mode=MEMORY; SELECT count(*) FROM sqlite_master", null); }
            catch (Exception) { cn.Dispose(); cn = null; throw DaoErr.E(3343, "Unrecognized database format '" + path + "'."); }
        }

        // The program names files Windows-style (AppPath\NONAME.prj) and in any letter case.
        internal static string Resolve(string name)
        {
            string p = name.Replace('\\', Path.DirectorySeparatorChar);
            if (File.Exists(p) || Path.DirectorySeparatorChar == '\\') return p;
            string full = Path.GetFullPath(p), cur = Path.GetPathRoot(full);
            foreach (var part in full.Substring(cur.Length).Split(Path.DirectorySeparatorChar))
            {
                string next = Path.Combine(cur, part);
                if (!File.Exists(next) && !Directory.Exists(next) && Directory.Exists(cur))
                    next = Directory.EnumerateFileSystemEntries(cur).FirstOrDefault(e =>
                        string.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase)) ?? next;
                cur = next;
            }
            return cur;
        }

        internal SqliteConnection Cn => cn ?? throw DaoErr.E(3420, "Object invalid or no longer set.");

        internal SqliteCommand Cmd(string sql, IList<object> pars)
        {
            var c = Cn.CreateCommand();
            c.CommandText = sql;
            if (pars != null)
                for (int i = 0; i < pars.Count; i++) c.Parameters.Add(new SqliteParameter("@p" + i, JetSql.ToBind(pars[i])));
            return c;
        }

        internal int Exec(string sql, IList<object> pars)
        {
            using (var c = Cmd(sql, pars))
                try { return c.ExecuteNonQuery(); } catch (SqliteException e) { throw DaoErr.Map(e); }
        }

        internal object Scalar(string sql, IList<object> pars)
        {
            using (var c = Cmd(sql, pars))
                try { return c.ExecuteScalar(); } catch (SqliteException e) { throw DaoErr.Map(e); }
        }

        public TableDefs TableDefs => new TableDefs(this);

        public Recordset OpenRecordset(string Name, object Type = null, object Options = null, object LockEdit = null)
        {
            bool table = JetSql.IsTableName(Name);
            int type = DaoErr.Given(Type) ? Convert.ToInt32(Type) : table ? (int)RecordsetTypeEnum.dbOpenTable : (int)RecordsetTypeEnum.dbOpenDynaset;
            if (table) return new Recordset(this, "SELECT *, rowid AS __rid FROM [" + Name.Trim().Trim('[', ']') + "]", null, type, Name.Trim().Trim('[', ']'));
            var pars = new List<object>();
            return Recordset.FromSql(this, JetSql.Translate(Name, null, pars), pars, type);
        }

        public void Execute(string Query, object Options = null)
        {
            var pars = new List<object>();
            string sql = JetSql.Translate(Query, null, pars);
            if (sql.TrimStart().StartsWith("select", StringComparison.OrdinalIgnoreCase))
                throw DaoErr.E(3065, "Cannot execute a select query.");
            Exec(sql, pars);
        }

        public TableDef CreateTableDef(object Name = null, object Attributes = null, object SourceTableName = null, object Connect = null)
            => new TableDef(null, DaoErr.Given(Name) ? Name.ToString() : "");

        public QueryDef CreateQueryDef(object Name = null, object SQLText = null)
            => new QueryDef(this, DaoErr.Given(SQLText) ? SQLText.ToString() : "");

        public void Close()
        {
            cn?.Dispose();
            cn = null;
        }
    }
}
