// Stand-in for DAO (the Microsoft DAO 3.6 object library, COM): the Jet SQL the program sends is
// passed to SQLite, translated only where SQLite reads it otherwise, and the value conversions
// between the program's types and the file's columns.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Mono.Data.Sqlite;

namespace DAO
{
    static class JetSql
    {
        static readonly Regex Tok = new Regex(@"'(?:[^']|'')*'?|""(?:[^""]|"""")*""?|\[[^\]]*\]?|[A-Za-z_][A-Za-z0-9_$]*|\d+(?:\.\d*)?|\s+|.", RegexOptions.Singleline);
        static readonly Regex Params = new Regex(@"^\s*PARAMETERS\s+([^;]*);", RegexOptions.IgnoreCase);

        internal static bool IsTableName(string s) => Regex.IsMatch(s, @"^\s*(\[[^\]]+\]|[A-Za-z_0-9$]+)\s*$") && !Regex.IsMatch(s, @"^\s*select\s*$", RegexOptions.IgnoreCase);

        // Names declared by a PARAMETERS clause, with their types.
        internal static Dictionary<string, string> Declared(string sql)
        {
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            var m = Params.Match(sql);
            if (m.Success)
                foreach (var p in m.Groups[1].Value.Split(','))
                {
                    var pm = Regex.Match(p, @"^\s*\[?([^\]\s]+)\]?\s*(\w*)");
                    if (pm.Success) d[pm.Groups[1].Value] = pm.Groups[2].Value;
                }
            return d;
        }

        // Jet SQL to SQLite: "delete * from" -> "delete from"; "..." strings -> '...'; trim$ -> trim;
        // val/csng/cdbl/int -> numbers that compare with quoted numbers as Jet compares them;
        // isNumeric -> jisnum; the column Index bracketed; distinctrow dropped; "set t.col =" ->
        // "set col ="; a parameter name (declared or not) -> @pN with its value added to pars.
        internal static string Translate(string sql, IDictionary<string, object> values, List<object> pars)
        {
            sql = Params.Replace(sql, "");
            var t = Tok.Matches(sql).Cast<Match>().Select(m => m.Value).ToList();
            var sig = Enumerable.Range(0, t.Count).Where(i => !string.IsNullOrWhiteSpace(t[i])).ToList();
            string first = sig.Count > 0 ? t[sig[0]].ToLowerInvariant() : "";
            var closers = new Stack<string>();
            string pending = null;
            bool inSet = false;
            var sb = new StringBuilder();
            for (int k = 0; k < sig.Count; k++)
            {
                int i = sig[k];
                string s = t[i], l = s.ToLowerInvariant(), prev = k > 0 ? t[sig[k - 1]].ToLowerInvariant() : "";
                string next = k + 1 < sig.Count ? t[sig[k + 1]] : "";
                if (k > 0 && sig[k - 1] < i - 1) sb.Append(' ');
                if (first == "update" && l == "set") inSet = true;
                if (l == "where") inSet = false;
                string name = s.StartsWith("[") ? s.Trim('[', ']') : s;
                if (s.StartsWith("\""))
                    sb.Append('\'').Append(s.Substring(1, Math.Max(0, s.Length - 2)).Replace("\"\"", "\"").Replace("'", "''")).Append('\'');
                else if (s.StartsWith("'")) sb.Append(s);
                else if (s == "*" && prev == "delete" && first == "delete") { }
                else if (s == "(") { closers.Push(pending); pending = null; sb.Append(s); }
                else if (s == ")") sb.Append(closers.Count > 0 ? closers.Pop() ?? ")" : ")");
                else if (values != null && (char.IsLetter(s[0]) || s[0] == '[') && next != "(" && prev != "." && values.ContainsKey(name))
                {
                    sb.Append("@p" + pars.Count);
                    pars.Add(values[name]);
                }
                else if (inSet && (prev == "set" || prev == ",") && next == "." && k + 3 < sig.Count && t[sig[k + 3]] == "=")
                    k++; // drops "t." before the column
                else if (next == "(" && (l == "val" || l == "csng" || l == "cdbl" || l == "int"))
                {
                    sb.Append(l == "val" ? "CAST(jval" : l == "int" ? "CAST(jint" : "CAST");
                    pending = l == "int" ? ") AS INTEGER)" : l == "val" ? ") AS REAL)" : " AS REAL)";
                }
                else if (next == "(" && l.EndsWith("trim$")) sb.Append(s.TrimEnd('$'));
                else if (next == "(" && l == "isnumeric") sb.Append("jisnum");
                else if (l == "index") sb.Append("[Index]");
                else if (l != "distinctrow") sb.Append(s);
            }
            return sb.ToString();
        }

        // Jet's Val, Int and IsNumeric for use inside SQL.
        [SqliteFunction(Name = "jval", Arguments = 1, FuncType = FunctionType.Scalar)]
        class JVal : SqliteFunction
        {
            public override object Invoke(object[] a) => a[0] is DBNull || a[0] == null ? (object)DBNull.Value : Conversion.Val(Conversions.ToString(a[0]));
        }

        [SqliteFunction(Name = "jint", Arguments = 1, FuncType = FunctionType.Scalar)]
        class JInt : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                // A value that does not convert gives Null in this stub, where Jet's Int raises a
                // type mismatch error.
                try { return a[0] is DBNull || a[0] == null ? (object)DBNull.Value : Math.Floor(Conversions.ToDouble(a[0])); }
                catch (InvalidCastException) { return DBNull.Value; }
            }
        }

        [SqliteFunction(Name = "jisnum", Arguments = 1, FuncType = FunctionType.Scalar)]
        class JIsNum : SqliteFunction
        {
            public override object Invoke(object[] a) => !(a[0] is DBNull) && a[0] != null && Information.IsNumeric(a[0]) ? 1L : 0L;
        }

        static bool registered;
        internal static void Register()
        {
            if (registered) return;
            registered = true;
            SqliteFunction.RegisterFunction(typeof(JVal));
            SqliteFunction.RegisterFunction(typeof(JInt));
            SqliteFunction.RegisterFunction(typeof(JIsNum));
        }

        // Declared column types: what the stand-in writes for each DAO type, and what it reads back.
        internal static string Decl(DataTypeEnum t, int size, bool auto)
        {
            switch (t)
            {
                case DataTypeEnum.dbBoolean: return "BIT";
                case DataTypeEnum.dbInteger: return "SMALLINT";
                case DataTypeEnum.dbLong: return auto ? "INTEGER PRIMARY KEY AUTOINCREMENT" : "LONG";
                case DataTypeEnum.dbSingle: return "REAL";
                case DataTypeEnum.dbDouble: return "DOUBLE";
                // NOCASE in SQLite folds only the ASCII letters, so accented letters still compare
                // by case here, unlike Jet text, which ignores case for them as well.
                case DataTypeEnum.dbMemo: return "LONGTEXT COLLATE NOCASE";
                default: return (size > 0 ? "TEXT(" + size + ")" : "TEXT") + " COLLATE NOCASE";
            }
        }

        internal static DataTypeEnum? FromDecl(string decl, out int size)
        {
            var m = Regex.Match(decl ?? "", @"^\s*(\w+)\s*(?:\(\s*(\d+))?");
            size = m.Groups[2].Success ? int.Parse(m.Groups[2].Value) : 0;
            switch (m.Groups[1].Value.ToUpperInvariant())
            {
                case "": return null;
                case "BIT": case "BOOL": case "BOOLEAN": case "YESNO": return DataTypeEnum.dbBoolean;
                case "SMALLINT": case "SHORT": return DataTypeEnum.dbInteger;
                case "LONG": case "INT": case "INTEGER": case "COUNTER": return DataTypeEnum.dbLong;
                case "REAL": case "SINGLE": return DataTypeEnum.dbSingle;
                case "DOUBLE": case "FLOAT": case "NUMERIC": return DataTypeEnum.dbDouble;
                case "LONGTEXT": case "MEMO": return DataTypeEnum.dbMemo;
                default: if (size == 0) size = 255; return DataTypeEnum.dbText;
            }
        }

        // A value read from the file, as the program's type for the column.
        internal static object FromDb(object v, DataTypeEnum? t)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            try
            {
                switch (t)
                {
                    case DataTypeEnum.dbBoolean: return Conversions.ToBoolean(v);
                    case DataTypeEnum.dbInteger: return Conversions.ToShort(v);
                    case DataTypeEnum.dbLong: return Conversions.ToInteger(v);
                    case DataTypeEnum.dbSingle: return Conversions.ToSingle(v);
                    case DataTypeEnum.dbDouble: return Conversions.ToDouble(v);
                    case DataTypeEnum.dbText: case DataTypeEnum.dbMemo: return Conversions.ToString(v);
                }
            }
            catch (Exception) { return v; }
            return v is long n && n >= int.MinValue && n <= int.MaxValue ? (object)(int)n : v;
        }

        // A value the program assigns to a field, converted as the engine converts it.
        internal static object ToField(object v, DataTypeEnum? t)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            try
            {
                switch (t)
                {
                    case DataTypeEnum.dbBoolean: return Conversions.ToBoolean(v);
                    case DataTypeEnum.dbInteger: return Conversions.ToShort(v);
                    case DataTypeEnum.dbLong: return Conversions.ToInteger(v);
                    case DataTypeEnum.dbSingle: return Conversions.ToSingle(v);
                    case DataTypeEnum.dbDouble: return Conversions.ToDouble(v);
                    case DataTypeEnum.dbText: case DataTypeEnum.dbMemo: return Conversions.ToString(v);
                }
                return v;
            }
            catch (OverflowException) { throw DaoErr.E(3349, "Numeric field overflow."); }
            catch (Exception) { throw DaoErr.E(3421, "Data type conversion error."); }
        }

        /// <summary>
        /// True is bound as 1 in this stub, while Jet stores a True Yes/No value as -1, so SQL that
        /// compares such a column with -1 does not match rows written here.
        /// </summary>
        internal static object ToBind(object v) => v is bool b ? (b ? 1L : 0L) : v is Enum ? Convert.ToInt64(v) : v ?? DBNull.Value;
    }
}
