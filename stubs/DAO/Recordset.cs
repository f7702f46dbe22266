// Stand-in for DAO (the Microsoft DAO 3.6 object library, COM): Recordset, Fields and Field.
// A recordset reads its rows into memory when it opens; AddNew, Edit and Delete write the change
// to the file at once by the row's rowid. DISTINCT, grouped and snapshot recordsets are
// read-only, as in the engine. RecordCount is the number of rows, whatever has been visited.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.VisualBasic.CompilerServices;
using Mono.Data.Sqlite;

namespace DAO
{
    public class Recordset : System.Dynamic.DynamicObject
    {
        internal class Col { public string Name, Default; public DataTypeEnum? Type; public int Size; public bool Base; }

        readonly Database db;
        readonly string sql, table;
        readonly List<object> pars;
        readonly int type;
        internal List<Col> Cols = new List<Col>();
        readonly List<object[]> rows = new List<object[]>();   // values, then rowid (null when read-only)
        int pos;
        object[] buf;                                           // row being edited or added
        bool adding, closed;
        public bool NoMatch { get; private set; }
        public Fields Fields { get; }

        static readonly Regex Simple = new Regex(@"^\s*select\s+(?!distinct\b)([^()]*?)\s+from\s+(\[[^\]]+\]|[A-Za-z_0-9$]+)(\s*(?:where\b|order\b|;|$).*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);

        // A query over one table, without DISTINCT or functions in its column list, can be updated.
        internal static Recordset FromSql(Database db, string sql, List<object> pars, int type)
        {
            var m = Simple.Match(sql);
            if (m.Success && type != (int)RecordsetTypeEnum.dbOpenSnapshot && !Regex.IsMatch(m.Groups[3].Value, @"\bgroup\s+by\b", RegexOptions.IgnoreCase))
                return new Recordset(db, "select " + m.Groups[1].Value + ", rowid AS __rid from " + m.Groups[2].Value + m.Groups[3].Value, pars, type, m.Groups[2].Value.Trim('[', ']'));
            return new Recordset(db, sql, pars, type, null);
        }

        internal Recordset(Database db, string sql, List<object> pars, int type, string table)
        {
            this.db = db; this.sql = sql; this.pars = pars; this.type = type; this.table = table;
            Fields = new Fields(this);
            var baseCols = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);   // column -> default
            if (table != null)
                using (var c = db.Cmd("PRAGMA table_info([" + table + "])", null))
                using (var r = c.ExecuteReader())
                    while (r.Read()) baseCols[r.GetString(1)] = r.IsDBNull(4) ? null : r.GetString(4);
            using (var c = db.Cmd(sql, pars))
                try
                {
                    using (var r = c.ExecuteReader())
                    {
                        int n = r.FieldCount - (table != null ? 1 : 0);
                        for (int i = 0; i < n; i++)
                            Cols.Add(new Col { Name = r.GetName(i), Type = JetSql.FromDecl(r.GetDataTypeName(i), out int size), Size = size,
                                               Base = baseCols.TryGetValue(r.GetName(i), out string d), Default = d });
                        while (r.Read())
                        {
                            var row = new object[n + 1];
                            for (int i = 0; i < n; i++) row[i] = JetSql.FromDb(r.GetValue(i), Cols[i].Type);
                            if (table != null) row[n] = r.GetValue(n);
                            rows.Add(row);
                        }
                    }
                }
                catch (SqliteException e) { throw DaoErr.Map(e); }
        }

        bool ReadOnly => table == null || type == (int)RecordsetTypeEnum.dbOpenSnapshot;
        bool Live(int i) => i >= 0 && i < rows.Count && rows[i] != null;
        void Check() { if (closed) throw DaoErr.E(3420, "Object invalid or no longer set."); var unused = db.Cn; }
        static Exception NoCurrent() => DaoErr.E(3021, "No current record.");

        public object this[object Item] { get => Fields[Item]; set => Fields[Item].Value = value; }

        // A field by name as a member (rs.Elevation), as late-bound callers use it.
        public override bool TryGetMember(System.Dynamic.GetMemberBinder binder, out object result)
        {
            result = Cols.Any(c => string.Equals(c.Name, binder.Name, StringComparison.OrdinalIgnoreCase)) ? Fields[binder.Name] : null;
            return result != null;
        }

        public int RecordCount { get { Check(); return rows.Count(r => r != null); } }
        public bool EOF { get { Check(); return pos >= rows.Count || RecordCount == 0; } }
        public bool BOF { get { Check(); return pos < 0 || RecordCount == 0; } }

        void Go(int to) { Check(); buf = null; pos = to; }
        int Step(int from, int dir) { int i = from + dir; while (i >= 0 && i < rows.Count && rows[i] == null) i += dir; return i; }

        public void MoveFirst() { if (RecordCount == 0) throw NoCurrent(); Go(Step(-1, 1)); }
        public void MoveLast(int Options = 0) { if (RecordCount == 0) throw NoCurrent(); Go(Step(rows.Count, -1)); }
        // As in DAO, a move from the last remaining record just deleted goes to EOF (no error).
        public void MoveNext() { if (pos >= rows.Count || rows.Count == 0) throw NoCurrent(); Go(Math.Min(Step(pos, 1), rows.Count)); }
        public void MovePrevious() { if (BOF) throw NoCurrent(); Go(Math.Max(Step(pos, -1), -1)); }
        public void Move(int Rows, object StartBookmark = null)
        {
            if (DaoErr.Given(StartBookmark)) Bookmark = StartBookmark;
            for (int i = 0; i < Math.Abs(Rows); i++) if (Rows > 0) MoveNext(); else MovePrevious();
        }

        public object Bookmark
        {
            get { if (!Live(pos)) throw NoCurrent(); return rows[pos]; }
            set { int i = rows.IndexOf(value as object[]); if (!Live(i)) throw DaoErr.E(3159, "Not a valid bookmark."); Go(i); }
        }

        // Criteria are Jet expressions over the recordset's columns, evaluated row by row in SQLite.
        public void FindFirst(string Criteria) => Find(Criteria, -1, 1);
        public void FindNext(string Criteria) => Find(Criteria, pos, 1);
        public void FindLast(string Criteria) => Find(Criteria, rows.Count, -1);
        public void FindPrevious(string Criteria) => Find(Criteria, pos, -1);

        void Find(string criteria, int from, int dir)
        {
            Check();
            string cols = string.Join(", ", Cols.Select((c, i) => "@c" + i + " AS [" + c.Name + "]"));
            using (var c = db.Cmd("SELECT CASE WHEN (" + JetSql.Translate(criteria, null, new List<object>()) + ") THEN 1 ELSE 0 END FROM (SELECT " + cols + ")", null))
                for (int i = Step(from, dir); i >= 0 && i < rows.Count; i = Step(i, dir))
                {
                    c.Parameters.Clear();
                    for (int j = 0; j < Cols.Count; j++) c.Parameters.Add(new SqliteParameter("@c" + j, JetSql.ToBind(rows[i][j])));
                    object r;
                    try { r = c.ExecuteScalar(); } catch (SqliteException e) { throw DaoErr.Map(e); }
                    if (Convert.ToInt64(r) == 1) { Go(i); NoMatch = false; return; }
                }
            NoMatch = true;
        }

        public void AddNew()
        {
            Check();
            if (ReadOnly) throw DaoErr.E(3027, "Cannot update. Database or object is read-only.");
            buf = new object[Cols.Count + 1];
            for (int i = 0; i < Cols.Count; i++)   // a new record shows the columns' default values
                buf[i] = Cols[i].Default == null ? DBNull.Value : JetSql.FromDb(db.Scalar("SELECT " + Cols[i].Default, null), Cols[i].Type);
            adding = true;
            changed.Clear();
        }

        public void Edit()
        {
            Check();
            if (ReadOnly) throw DaoErr.E(3027, "Cannot update. Database or object is read-only.");
            if (!Live(pos)) throw NoCurrent();
            buf = (object[])rows[pos].Clone();
            adding = false;
            changed.Clear();
        }

        readonly HashSet<int> changed = new HashSet<int>();

        public void Update(int UpdateType = (int)UpdateTypeEnum.dbUpdateRegular, bool Force = false)
        {
            Check();
            if (buf == null) throw DaoErr.E(3020, "Update or CancelUpdate without AddNew or Edit.");
            var idx = changed.ToList();
            var vals = idx.Select(i => buf[i]).ToList();
            string names = string.Join(", ", idx.Select(i => "[" + Cols[i].Name + "]"));
            if (adding)
            {
                db.Exec(idx.Count == 0 ? "INSERT INTO [" + table + "] DEFAULT VALUES"
                    : "INSERT INTO [" + table + "] (" + names + ") VALUES (" + string.Join(", ", idx.Select((i, k) => "@p" + k)) + ")", vals);
                long id = Convert.ToInt64(db.Scalar("SELECT last_insert_rowid()", null));
                var row = new object[Cols.Count + 1];
                row[Cols.Count] = id;
                using (var c = db.Cmd("SELECT * FROM [" + table + "] WHERE rowid = " + id, null))
                using (var r = c.ExecuteReader())
                    if (r.Read())
                        for (int i = 0; i < Cols.Count; i++)
                        {
                            int o = Enumerable.Range(0, r.FieldCount).Where(j => string.Equals(r.GetName(j), Cols[i].Name, StringComparison.OrdinalIgnoreCase)).DefaultIfEmpty(-1).First();
                            row[i] = o < 0 ? DBNull.Value : JetSql.FromDb(r.GetValue(o), Cols[i].Type);
                        }
                rows.Add(row);
            }
            else if (idx.Count > 0)
            {
                vals.Add(buf[Cols.Count]);
                db.Exec("UPDATE [" + table + "] SET " + string.Join(", ", idx.Select((i, k) => "[" + Cols[i].Name + "] = @p" + k)) + " WHERE rowid = @p" + idx.Count, vals);
                Array.Copy(buf, rows[pos], buf.Length);
            }
            buf = null;
        }

        public void CancelUpdate() => buf = null;
        public EditModeEnum EditMode => buf == null ? EditModeEnum.dbEditNone : adding ? EditModeEnum.dbEditAdd : EditModeEnum.dbEditInProgress;

        public void Delete()
        {
            Check();
            if (ReadOnly) throw DaoErr.E(3027, "Cannot update. Database or object is read-only.");
            if (!Live(pos)) throw NoCurrent();
            db.Exec("DELETE FROM [" + table + "] WHERE rowid = @p0", new List<object> { rows[pos][Cols.Count] });
            rows[pos] = null;
            buf = null;
        }

        // Rows from the current one on, as an array (field, row); Nothing when none is left.
        public object GetRows(object NumRows = null)
        {
            var got = new List<object[]>();
            int want = DaoErr.Given(NumRows) ? Convert.ToInt32(NumRows) : 1;
            while (got.Count < want && !EOF) { if (Live(pos)) got.Add(rows[pos]); Go(Math.Min(Step(pos, 1), rows.Count)); }
            if (got.Count == 0) return null;
            var a = new object[Cols.Count, got.Count];
            for (int r = 0; r < got.Count; r++) for (int c = 0; c < Cols.Count; c++) a[c, r] = got[r][c];
            return a;
        }

        public Recordset OpenRecordset(object Type = null, object Options = null)
        {
            Check();
            return new Recordset(db, sql, pars, DaoErr.Given(Type) ? Convert.ToInt32(Type) : type, table);
        }

        public void Close() { closed = true; buf = null; }

        internal object Get(int i)
        {
            Check();
            if (buf != null) return buf[i];
            if (!Live(pos)) throw NoCurrent();
            return rows[pos][i];
        }

        internal void Set(int i, object v)
        {
            Check();
            if (buf == null) throw DaoErr.E(3020, "Update or CancelUpdate without AddNew or Edit.");
            if (!Cols[i].Base) throw DaoErr.E(3164, "Field cannot be updated.");
            buf[i] = JetSql.ToField(v, Cols[i].Type);
            changed.Add(i);
        }
    }

    public class Fields : IEnumerable
    {
        readonly Recordset rs;
        readonly TableDef td;
        internal Fields(Recordset rs) { this.rs = rs; }
        internal Fields(TableDef td) { this.td = td; }

        List<Field> All => rs != null ? rs.Cols.Select((c, i) => new Field(rs, i)).ToList() : td.List;

        public Field this[object Item]
        {
            get
            {
                var all = All;
                if (!(Item is string) && Microsoft.VisualBasic.Information.IsNumeric(Item))
                {
                    int i = Convert.ToInt32(Item);
                    if (i >= 0 && i < all.Count) return all[i];
                }
                else if (all.FirstOrDefault(f => string.Equals(f.Name, Convert.ToString(Item), StringComparison.OrdinalIgnoreCase)) is Field f) return f;
                throw DaoErr.E(3265, "Item not found in this collection.");
            }
        }

        public int Count => All.Count;
        public IEnumerator GetEnumerator() => All.GetEnumerator();
        public void Refresh() { }
        public void Append(object Object) => td.Append((Field)Object);
        public void Delete(string Name) => td.Delete(this[Name]);
    }

    // A field of a recordset (its Value is the current row's) or of a table definition. It converts
    // like its value, so Visual Basic can use rs("f") where it wants a number or text, and add to or
    // subtract from it.
    public class Field : IConvertible
    {
        readonly Recordset rs;
        readonly int index;
        internal TableDef Table;
        string name;
        object dflt;
        internal Field(Recordset rs, int index) { this.rs = rs; this.index = index; }
        internal Field(TableDef table, string name, DataTypeEnum type, int size) { Table = table; this.name = name; Type = (short)type; Size = size; }

        public string Name
        {
            get => rs != null ? rs.Cols[index].Name : name;
            set { Table?.Rename(this, name, value); name = value; }
        }
        public short Type { get; set; }
        public int Size { get; set; }
        public int Attributes { get; set; }
        public bool Required { get; set; }
        public bool AllowZeroLength { get; set; }
        public object DefaultValue
        {
            get => dflt ?? "";
            set { bool same = Equals(Convert.ToString(dflt), Convert.ToString(value)); dflt = value; if (!same) Table?.Rebuild(); }
        }

        public object Value
        {
            get => rs != null ? rs.Get(index) : throw DaoErr.E(3219, "Invalid operation.");
            set { if (rs != null) rs.Set(index, value); else throw DaoErr.E(3219, "Invalid operation."); }
        }

        // Column definition for CREATE/ALTER TABLE.
        internal string Sql(bool alter)
        {
            bool auto = (Attributes & (int)FieldAttributeEnum.dbAutoIncrField) != 0;
            string s = "[" + name + "] " + JetSql.Decl((DataTypeEnum)Type, Size, auto && !alter);
            string d = Convert.ToString(dflt)?.Trim();
            if (!string.IsNullOrEmpty(d))
                s += " DEFAULT " + (double.TryParse(d, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out _) ? d : "'" + d.Trim('"').Replace("'", "''") + "'");
            return s + (Required && !alter && !auto ? " NOT NULL" : "");
        }

        public static object operator +(Field a, object b) => Operators.AddObject(a.Value, b is Field f ? f.Value : b);
        public static object operator -(Field a, object b) => Operators.SubtractObject(a.Value, b is Field f ? f.Value : b);
        public override string ToString() => Convert.ToString(Value);
        public TypeCode GetTypeCode() => Convert.GetTypeCode(Value);
        public bool ToBoolean(IFormatProvider p) => Convert.ToBoolean(Value, p);
        public byte ToByte(IFormatProvider p) => Convert.ToByte(Value, p);
        public char ToChar(IFormatProvider p) => Convert.ToChar(Value, p);
        public DateTime ToDateTime(IFormatProvider p) => Convert.ToDateTime(Value, p);
        public decimal ToDecimal(IFormatProvider p) => Convert.ToDecimal(Value, p);
        public double ToDouble(IFormatProvider p) => Convert.ToDouble(Value, p);
        public short ToInt16(IFormatProvider p) => Convert.ToInt16(Value, p);
        public int ToInt32(IFormatProvider p) => Convert.ToInt32(Value, p);
        public long ToInt64(IFormatProvider p) => Convert.ToInt64(Value, p);
        public sbyte ToSByte(IFormatProvider p) => Convert.ToSByte(Value, p);
        public float ToSingle(IFormatProvider p) => Convert.ToSingle(Value, p);
        public string ToString(IFormatProvider p) => Convert.ToString(Value, p);
        public object ToType(Type t, IFormatProvider p) => Convert.ChangeType(Value, t, p);
        public ushort ToUInt16(IFormatProvider p) => Convert.ToUInt16(Value, p);
        public uint ToUInt32(IFormatProvider p) => Convert.ToUInt32(Value, p);
        public ulong ToUInt64(IFormatProvider p) => Convert.ToUInt64(Value, p);
    }
}
