// Stand-in for DAO (the Microsoft DAO 3.6 object library, COM): TableDefs, TableDef, QueryDef and
// Parameters. Table definitions are read from and written to the SQLite file's schema at once.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualBasic.CompilerServices;

namespace DAO
{
    public class TableDefs : IEnumerable
    {
        readonly Database db;
        internal TableDefs(Database db) { this.db = db; }

        List<string> Names()
        {
            var l = new List<string>();
            using (var c = db.Cmd("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' ORDER BY rowid", null))
            using (var r = c.ExecuteReader())
                while (r.Read()) l.Add(r.GetString(0));
            return l;
        }

        public TableDef this[object Item]
        {
            get
            {
                var n = Names();
                string name = Item is string s ? n.FirstOrDefault(x => string.Equals(x, s, StringComparison.OrdinalIgnoreCase))
                    : Convert.ToInt32(Item) >= 0 && Convert.ToInt32(Item) < n.Count ? n[Convert.ToInt32(Item)] : null;
                if (name == null) throw DaoErr.E(3265, "Item not found in this collection.");
                return new TableDef(db, name);
            }
        }

        public int Count => Names().Count;
        public IEnumerator GetEnumerator() => Names().Select(n => new TableDef(db, n)).GetEnumerator();
        public void Refresh() { }

        public void Append(object Object)
        {
            var td = (TableDef)Object;
            if (td.List.Count == 0) throw DaoErr.E(3264, "No field defined--cannot append TableDef or Index.");
            db.Exec("CREATE TABLE [" + td.Name + "] (" + string.Join(", ", td.List.Select(f => f.Sql(false))) + ")", null);
            td.Attach(db);
        }

        public void Delete(string Name)
        {
            var t = this[Name];
            db.Exec("DROP TABLE [" + t.Name + "]", null);
        }
    }

    public class TableDef
    {
        Database db;
        string name;
        internal List<Field> List = new List<Field>();
        public Fields Fields { get; }

        internal TableDef(Database db, string name)
        {
            this.name = name;
            Fields = new Fields(this);
            if (db == null) return;
            using (var c = db.Cmd("PRAGMA table_info([" + name + "])", null))
            using (var r = c.ExecuteReader())
                while (r.Read())
                {
                    var t = JetSql.FromDecl(r.GetString(2), out int size) ?? DataTypeEnum.dbText;
                    bool auto = r.GetInt64(5) > 0 && r.GetString(2).ToUpperInvariant() == "INTEGER";
                    List.Add(new Field(null, r.GetString(1), t, size)
                    {
                        Required = r.GetInt64(3) != 0, DefaultValue = r.IsDBNull(4) ? null : r.GetString(4).Trim('\''),
                        Attributes = auto ? (int)FieldAttributeEnum.dbAutoIncrField : 0
                    });
                }
            Attach(db);
        }

        internal void Attach(Database d)
        {
            db = d;
            foreach (var f in List) f.Table = this;
        }

        public string Name
        {
            get => name;
            set { db?.Exec("ALTER TABLE [" + name + "] RENAME TO [" + value + "]", null); name = value; }
        }

        public Field CreateField(object Name = null, object Type = null, object Size = null)
            => new Field(null, DaoErr.Given(Name) ? Name.ToString() : "", DaoErr.Given(Type) ? (DataTypeEnum)Convert.ToInt32(Type) : DataTypeEnum.dbText,
                         DaoErr.Given(Size) ? Convert.ToInt32(Size) : 0);

        internal void Append(Field f)
        {
            if (List.Any(x => string.Equals(x.Name, f.Name, StringComparison.OrdinalIgnoreCase)))
                throw DaoErr.E(3191, "Cannot define field '" + f.Name + "' more than once.");
            db?.Exec("ALTER TABLE [" + name + "] ADD COLUMN " + f.Sql(true), null);
            if (db != null) f.Table = this;
            List.Add(f);
        }

        internal void Delete(Field f)
        {
            db?.Exec("ALTER TABLE [" + name + "] DROP COLUMN [" + f.Name + "]", null);
            List.Remove(f);
        }

        internal void Rename(Field f, string from, string to) => db?.Exec("ALTER TABLE [" + name + "] RENAME COLUMN [" + from + "] TO [" + to + "]", null);

        // A new default for a column of a stored table: the table is rebuilt with its rows.
        internal void Rebuild()
        {
            if (db == null) return;
            try
            {
                db.Exec("BEGIN; CREATE TABLE [" + name + "__dao] (" + string.Join(", ", List.Select(f => f.Sql(false))) + "); INSERT INTO [" + name
                    + "__dao] SELECT * FROM [" + name + "]; DROP TABLE [" + name + "]; ALTER TABLE [" + name + "__dao] RENAME TO [" + name + "]; COMMIT;", null);
            }
            catch (Exception) { try { db.Exec("ROLLBACK", null); } catch (Exception) { } throw; }
        }
    }

    public class QueryDef
    {
        readonly Database db;
        public string SQL { get; set; }
        public Parameters Parameters { get; }

        internal QueryDef(Database db, string sql)
        {
            this.db = db;
            SQL = sql;
            Parameters = new Parameters(JetSql.Declared(sql));
        }

        public Recordset OpenRecordset(object Type = null, object Options = null, object LockEdit = null)
        {
            var pars = new List<object>();
            string sql = JetSql.Translate(SQL, Parameters.Values(), pars);
            return Recordset.FromSql(db, sql, pars, DaoErr.Given(Type) ? Convert.ToInt32(Type) : (int)RecordsetTypeEnum.dbOpenDynaset);
        }

        public void Execute(object Options = null)
        {
            var pars = new List<object>();
            db.Exec(JetSql.Translate(SQL, Parameters.Values(), pars), pars);
        }

        public void Close() { }
    }

    // Declared parameters (PARAMETERS p Text;) and, as in the engine, names the query leaves
    // unresolved ([pSt]): any name the program sets becomes a parameter.
    public class Parameters : IEnumerable
    {
        readonly List<Parameter> list = new List<Parameter>();
        internal Parameters(Dictionary<string, string> declared)
        {
            foreach (var d in declared) list.Add(new Parameter { Name = d.Key, Type = d.Value });
        }

        public Parameter this[object Item]
        {
            get
            {
                // A number outside the list throws .NET's ArgumentOutOfRangeException in this
                // stub, not DAO's error 3265, Item not found in this collection.
                if (!(Item is string s)) return list[Convert.ToInt32(Item)];
                var p = list.FirstOrDefault(x => string.Equals(x.Name, s, StringComparison.OrdinalIgnoreCase));
                // Any unknown name is added, even one the query never mentions. DAO raises 3265
                // for a name that is neither declared nor left unresolved by the query.
                if (p == null) list.Add(p = new Parameter { Name = s, Type = "" });
                return p;
            }
        }

        public int Count => list.Count;
        public IEnumerator GetEnumerator() => list.GetEnumerator();

        internal Dictionary<string, object> Values() => list.ToDictionary(p => p.Name,
            p => p.Value == null || p.Value is DBNull ? DBNull.Value : p.Type.Equals("text", StringComparison.OrdinalIgnoreCase) ? Conversions.ToString(p.Value) : p.Value,
            StringComparer.OrdinalIgnoreCase);
    }

    public class Parameter
    {
        public string Name { get; internal set; }
        internal string Type;
        public object Value { get; set; }
    }
}
