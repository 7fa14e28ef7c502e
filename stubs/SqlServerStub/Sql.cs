/*
 * Keeps one shared-cache in-memory SQLite database per catalogue name, held open by a static
 * keeper connection, and answers T-SQL batches and procedure calls by translating them and writing
 * TDS tokens through TdsWriter. Procedures and functions are kept in static dictionaries keyed by
 * catalogue and bare name, and all execution runs under one lock.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStub
{
    /// <summary>
    /// A stored procedure: its parameters (name and SQL type) and its body.
    /// </summary>
    internal sealed class Procedure
    {
        public List<KeyValuePair<string, string>> Parameters = new List<KeyValuePair<string, string>>();
        public string Body;
    }

    /// <summary>
    /// Runs T-SQL on SQLite: one in-memory database per catalogue, kept while the stand-in runs.
    /// </summary>
    internal sealed class Sql : IDisposable
    {
        private static readonly ConcurrentDictionary<string, SqliteConnection> Keepers = new ConcurrentDictionary<string, SqliteConnection>(StringComparer.OrdinalIgnoreCase);
        private static readonly ConcurrentDictionary<string, Procedure> Procedures = new ConcurrentDictionary<string, Procedure>(StringComparer.OrdinalIgnoreCase);
        private static readonly ConcurrentDictionary<string, KeyValuePair<string, string>> Functions = new ConcurrentDictionary<string, KeyValuePair<string, string>>(StringComparer.OrdinalIgnoreCase);
        private static readonly object Lock = new object();
        private static readonly string Keywords = "SELECT|INSERT|UPDATE|DELETE|SET|CREATE|DROP|ALTER|EXEC|EXECUTE|DECLARE|IF";

        private readonly string database;
        private readonly SqliteConnection connection;

        public Sql(string database)
        {
            this.database = database;
            string source = "Data Source=file:" + database.ToLowerInvariant() + "?mode=memory&cache=shared";
            Keepers.GetOrAdd(database, _ =>
            {
                var keeper = new SqliteConnection(source);
                keeper.Open();
                return keeper;
            });
            connection = new SqliteConnection(source);
            connection.Open();
        }

        public void Dispose()
        {
            connection.Dispose();
        }

        /// <summary>
        /// Runs a batch statement by statement, writing each result and count; an error ends the batch.
        /// </summary>
        public void Execute(string batch, IDictionary<string, object> parameters, TdsWriter w, bool inProcedure)
        {
            byte done = inProcedure ? (byte)0xFF : (byte)0xFD;
            lock (Lock)
            {
                Match function = Regex.Match(batch, @"^\s*CREATE\s+FUNCTION\s+([\w\.\[\]]+)\s*\(\s*(@\w+)[^)]*\).*?\bRETURN\s*\((.*)\)\s*END\s*$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
                if (function.Success)
                {
                    Functions[database + "." + Bare(function.Groups[1].Value)] = new KeyValuePair<string, string>(function.Groups[2].Value, function.Groups[3].Value);
                    w.Done(done, 0, 0);
                    return;
                }
                if (Regex.IsMatch(batch, @"^\s*CREATE\s+PROC(EDURE)?\b", RegexOptions.IgnoreCase))
                {
                    CreateProcedure(batch);
                    w.Done(done, 0, 0);
                    return;
                }
                List<string> statements = Split(batch);
                for (int i = 0; i < statements.Count; i++)
                {
                    int more = i < statements.Count - 1 ? 1 : 0;
                    try
                    {
                        Run(statements[i], parameters, w, done, more);
                    }
                    catch (SqliteException ex)
                    {
                        // The first SQLite error ends the whole batch here, whereas SQL Server
                        // ends only the failing statement for most severity-16 errors, such as a
                        // constraint violation, and runs the rest of the batch.
                        w.Error(ErrorNumber(ex.Message), ex.Message);
                        w.Done(done, 0x02, 0);
                        return;
                    }
                }
                if (statements.Count == 0)
                {
                    w.Done(done, 0, 0);
                }
            }
        }

        /// <summary>
        /// A stored-procedure call: the procedure's body with its parameters bound.
        /// </summary>
        public void Call(string name, List<KeyValuePair<string, object>> arguments, TdsWriter w)
        {
            string bare = Bare(name);
            if (bare.Equals("sp_procedure_params_100_managed", StringComparison.OrdinalIgnoreCase))
            {
                DescribeParameters(Bare((string)arguments[0].Value), w);
                return;
            }
            Procedure procedure;
            if (!Procedures.TryGetValue(database + "." + bare, out procedure))
            {
                w.Error(2812, "Could not find stored procedure '" + bare + "'.");
                w.Done(0xFF, 0x02, 0);
                return;
            }
            var bound = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (var argument in arguments)
            {
                bound[argument.Key] = argument.Value;
            }
            // The body runs as a plain batch, and no return-status token or output parameter
            // values are written, which SQL Server sends after an RPC call.
            Execute(procedure.Body, bound, w, true);
        }

        private void Run(string statement, IDictionary<string, object> parameters, TdsWriter w, byte done, int more)
        {
            // SET statements are acknowledged with a DONE token and otherwise ignored, unlike SQL
            // Server, which applies the option to the session.
            if (Regex.IsMatch(statement, @"^SET\s", RegexOptions.IgnoreCase))
            {
                w.Done(done, more, 0);
                return;
            }
            Match columns = Regex.Match(statement, @"^SELECT\s+\*\s+FROM\s+syscolumns\s+INNER\s+JOIN\s+sysobjects\s+ON\s+syscolumns\.id\s*=\s*sysobjects\.id\s+WHERE\s+sysobjects\.name\s*=\s*'((?:[^']|'')*)'$", RegexOptions.IgnoreCase);
            if (columns.Success)
            {
                ColumnsOf(columns.Groups[1].Value.Replace("''", "'"), w, done, more);
                return;
            }

            Match allowDelete = Regex.Match(statement, @"^SELECT\s+(?:dbo\.)?(\w+_allowdelete)\((.+)\)\s+AS\s+(\w+)$", RegexOptions.IgnoreCase);
            if (allowDelete.Success)
            {
                AllowDelete(allowDelete.Groups[1].Value, allowDelete.Groups[2].Value, allowDelete.Groups[3].Value, w, done, more);
                return;
            }

            using (var command = connection.CreateCommand())
            {
                command.CommandText = Translate(statement);
                foreach (var parameter in parameters)
                {
                    if (command.CommandText.IndexOf(parameter.Key, StringComparison.OrdinalIgnoreCase) >= 0)
                    {
                        command.Parameters.AddWithValue(parameter.Key, parameter.Value ?? DBNull.Value);
                    }
                }
                using (var reader = command.ExecuteReader())
                {
                    if (reader.FieldCount == 0)
                    {
                        w.Done(done, 0x10 | more, Math.Max(reader.RecordsAffected, 0));
                        return;
                    }
                    var rows = new List<object[]>();
                    while (reader.Read())
                    {
                        var row = new object[reader.FieldCount];
                        reader.GetValues(row);
                        rows.Add(row);
                    }
                    var described = new List<Column>();
                    var schema = reader.GetSchemaTable();
                    // Identity queries are reported as bigint, while SQL Server's SCOPE_IDENTITY()
                    // returns numeric(38,0).
                    bool identity = Regex.IsMatch(statement, @"^SELECT\s+last_insert_rowid|SCOPE_IDENTITY", RegexOptions.IgnoreCase);
                    for (int c = 0; c < reader.FieldCount; c++)
                    {
                        string declared = identity ? "bigint" : FullType(schema.Rows[c], reader.GetDataTypeName(c));
                        if (declared.Equals("INTEGER", StringComparison.OrdinalIgnoreCase) || declared.Equals("REAL", StringComparison.OrdinalIgnoreCase) || declared.Equals("TEXT", StringComparison.OrdinalIgnoreCase) || declared.Equals("BLOB", StringComparison.OrdinalIgnoreCase))
                        {
                            declared = string.Empty;
                        }
                        int index = c;
                        described.Add(Values.Describe(reader.GetName(c), declared, rows.Select(r => r[index])));
                    }
                    WriteRows(w, described, rows, done, more);
                }
            }
        }

        /// <summary>
        /// The answer of a table's &lt;table&gt;_allowdelete(id) function; 1 (may delete) for a table without one.
        /// </summary>
        private void AllowDelete(string name, string id, string alias, TdsWriter w, byte done, int more)
        {
            // In this stub a table without the function yields 1, where SQL Server raises an error
            // for a call to a user-defined function that does not exist.
            object answer = 1L;
            KeyValuePair<string, string> function;
            if (Functions.TryGetValue(database + "." + name, out function))
            {
                using (var command = connection.CreateCommand())
                {
                    command.CommandText = Translate(function.Value);
                    command.Parameters.AddWithValue(function.Key, id);
                    answer = command.ExecuteScalar();
                }
            }
            WriteRows(w, new List<Column> { new Column { Name = alias, Kind = Kind.Int } }, new List<object[]> { new[] { answer } }, done, more);
        }

        /// <summary>
        /// The declared type with its size ("decimal(12,2)"), read from the column's table.
        /// </summary>
        private string FullType(System.Data.DataRow schema, string declared)
        {
            string table = Convert.ToString(schema["BaseTableName"]);
            if (declared.Length == 0 || table.Length == 0)
            {
                return declared;
            }
            using (var command = connection.CreateCommand())
            {
                command.CommandText = "SELECT type FROM pragma_table_info($table) WHERE name = $column";
                command.Parameters.AddWithValue("$table", table);
                command.Parameters.AddWithValue("$column", Convert.ToString(schema["BaseColumnName"]));
                return Convert.ToString(command.ExecuteScalar() ?? declared);
            }
        }

        private static void WriteRows(TdsWriter w, List<Column> columns, List<object[]> rows, byte done, int more)
        {
            Values.WriteMetadata(w, columns);
            foreach (object[] row in rows)
            {
                w.Byte(0xD1);
                for (int c = 0; c < columns.Count; c++)
                {
                    Values.WriteValue(w, columns[c], row[c]);
                }
            }
            w.Done(done, 0x10 | more, rows.Count, 0xC1);
        }

        /// <summary>
        /// The answer to the syscolumns/sysobjects query: name, length (bytes) and isnullable of each column.
        /// </summary>
        private void ColumnsOf(string table, TdsWriter w, byte done, int more)
        {
            var rows = new List<object[]>();
            using (var command = connection.CreateCommand())
            {
                command.CommandText = "SELECT name, type, \"notnull\" FROM pragma_table_info($table)";
                command.Parameters.AddWithValue("$table", table);
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        rows.Add(new object[] { reader.GetString(0), (long)ByteLength(reader.GetString(1)), reader.GetInt64(2) == 0 ? 1L : 0L });
                    }
                }
            }
            // SQL Server's syscolumns has many more columns than these three, so a reader that
            // asks for any other column by name will not find it here.
            var columns = new List<Column>
            {
                new Column { Name = "name", Kind = Kind.NVarChar },
                new Column { Name = "length", Kind = Kind.SmallInt },
                new Column { Name = "isnullable", Kind = Kind.Int }
            };
            WriteRows(w, columns, rows, done, more);
        }

        private static int ByteLength(string type)
        {
            string t = type.ToLowerInvariant();
            Match size = Regex.Match(t, @"\((\d+)");
            if (t.StartsWith("nvarchar") || t.StartsWith("nchar")) return size.Success ? int.Parse(size.Groups[1].Value) * 2 : 8000;
            if (t.StartsWith("varchar") || t.StartsWith("char")) return size.Success ? int.Parse(size.Groups[1].Value) : 8000;
            if (t == "bit" || t == "tinyint") return 1;
            if (t == "smallint") return 2;
            if (t == "bigint" || t.Contains("float") || t.Contains("datetime") || t == "money") return 8;
            if (t.StartsWith("decimal") || t.StartsWith("numeric")) return 9;
            return 4;
        }

        private void CreateProcedure(string batch)
        {
            Match m = Regex.Match(batch, @"^\s*CREATE\s+PROC(?:EDURE)?\s+([\w\.\[\]]+)(.*?)\bAS\b(.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            var procedure = new Procedure { Body = m.Groups[3].Value.Trim() };
            foreach (Match p in Regex.Matches(m.Groups[2].Value, @"(@\w+)\s+(\w+(?:\s*\([^)]*\))?)"))
            {
                procedure.Parameters.Add(new KeyValuePair<string, string>(p.Groups[1].Value, p.Groups[2].Value));
            }
            Procedures[database + "." + Bare(m.Groups[1].Value)] = procedure;
        }

        /// <summary>
        /// The answer to sp_procedure_params_100_managed, which SqlCommandBuilder.DeriveParameters asks:
        /// one row a parameter with its SqlDbType, size, precision and scale.
        /// </summary>
        private void DescribeParameters(string name, TdsWriter w)
        {
            var rows = new List<object[]>();
            Procedure procedure;
            if (Procedures.TryGetValue(database + "." + name, out procedure))
            {
                foreach (var parameter in procedure.Parameters)
                {
                    string type = parameter.Value.ToLowerInvariant();
                    Match size = Regex.Match(type, @"\((\d+)(?:\s*,\s*(\d+))?");
                    string bare = Regex.Replace(type, @"\s*\(.*", string.Empty);
                    int sqlDbType = Array.IndexOf(new[] { "bigint", "binary", "bit", "char", "datetime", "decimal", "float", "image", "int", "money", "nchar", "ntext", "nvarchar", "real", "uniqueidentifier", "smalldatetime", "smallint", "smallmoney", "text", "timestamp", "tinyint", "varbinary", "varchar" }, bare == "numeric" ? "decimal" : bare);
                    bool hasSize = size.Success && bare != "decimal" && bare != "numeric";
                    // Every parameter is reported as input (1), types outside the list as NVarChar
                    // (12), and datetime precision as null, where SQL Server marks output
                    // parameters as such.
                    rows.Add(new object[]
                    {
                        parameter.Key, 1L, (long)(sqlDbType < 0 ? 12 : sqlDbType), hasSize ? (object)long.Parse(size.Groups[1].Value) : DBNull.Value,
                        size.Success && !hasSize ? long.Parse(size.Groups[1].Value) : 0L, size.Groups[2].Success ? long.Parse(size.Groups[2].Value) : 0L, DBNull.Value
                    });
                }
            }
            var columns = new List<Column>
            {
                new Column { Name = "PARAMETER_NAME", Kind = Kind.NVarChar },
                new Column { Name = "PARAMETER_TYPE", Kind = Kind.SmallInt },
                new Column { Name = "MANAGED_DATA_TYPE", Kind = Kind.SmallInt },
                new Column { Name = "CHARACTER_MAXIMUM_LENGTH", Kind = Kind.Int },
                new Column { Name = "NUMERIC_PRECISION", Kind = Kind.SmallInt },
                new Column { Name = "NUMERIC_SCALE", Kind = Kind.SmallInt },
                new Column { Name = "SS_DATETIME_PRECISION", Kind = Kind.Int }
            };
            WriteRows(w, columns, rows, 0xFF, 0);
        }

        private static string Bare(string name)
        {
            string last = name.Split('.').Last();
            return last.Trim('[', ']');
        }

        /// <summary>
        /// The T-SQL forms Lanlerix writes that SQLite lacks, written the SQLite way.
        /// </summary>
        private static string Translate(string statement)
        {
            string s = Regex.Replace(statement, @"\[dbo\]\.|\bdbo\.", string.Empty, RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"\bSCOPE_IDENTITY\(\)", "last_insert_rowid()", RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"\bOBJECT_ID\(\s*([^,]+?)\s*,\s*N?'U'\s*\)", "(SELECT 1 FROM sqlite_master WHERE type='table' AND lower(name)=lower($1))", RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"\bGETDATE\(\)", "datetime('now','localtime')", RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"\bint\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?\s+PRIMARY\s+KEY", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase);
            s = Regex.Replace(s, @"(?<![\w'])N'", "'");
            return s;
        }

        /// <summary>
        /// Statements end at ';' or at a line that starts with a statement keyword, outside quotes.
        /// </summary>
        private static List<string> Split(string batch)
        {
            var statements = new List<string>();
            var current = new StringBuilder();
            bool quoted = false;
            for (int i = 0; i < batch.Length; i++)
            {
                char c = batch[i];
                if (c == '\'')
                {
                    quoted = !quoted;
                }
                bool end = !quoted && (c == ';' || (c == '\n' && Regex.IsMatch(batch.Substring(i + 1), @"^\s*(" + Keywords + @")\b", RegexOptions.IgnoreCase)));
                if (end)
                {
                    Add(statements, current);
                    continue;
                }
                current.Append(c);
            }
            Add(statements, current);
            return statements;
        }

        private static void Add(List<string> statements, StringBuilder current)
        {
            string statement = current.ToString().Trim();
            if (statement.Length > 0)
            {
                statements.Add(statement);
            }
            current.Clear();
        }

        /// <summary>
        /// Only these SQLite message fragments map to SQL Server error numbers, and any other
        /// failure gets 50000; the message text stays SQLite's own, not SQL Server's wording.
        /// </summary>
        private static int ErrorNumber(string message)
        {
            if (message.Contains("no such table")) return 208;
            if (message.Contains("no such column")) return 207;
            if (message.Contains("no such function")) return 195;
            if (message.Contains("syntax error")) return 102;
            if (message.Contains("UNIQUE")) return 2627;
            if (message.Contains("NOT NULL")) return 515;
            return 50000;
        }
    }
}
