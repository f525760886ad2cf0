// Stands in for System.Data.OleDb with the Jet provider (Microsoft.Jet.OLEDB.4.0), which Mono lacks
// (its OleDb throws "OleDb is not implemented"). Only the members the program calls; each hands its work
// to SQLite through Mono.Data.Sqlite on the file the connection string's Data Source names.
// Each call locks on the connection, so that threads sharing one take turns.
using System.Collections.Generic;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public class OleDbConnection
    {
        internal readonly SqliteConnection Db;

        public OleDbConnection(string connectionString)
        {
            var cs = new DbConnectionStringBuilder { ConnectionString = connectionString };
            Db = new SqliteConnection(new SqliteConnectionStringBuilder
                { DataSource = (string)cs["Data Source"], FailIfMissing = true }.ConnectionString);
        }

        public void Open()
        {
            lock (this)
            {
                if (Db.State != ConnectionState.Closed)
                    throw new InvalidOperationException("The connection was not closed. The connection's current state is open.");
                Db.Open();
            }
        }

        public void Close() { lock (this) Db.Close(); }

        public OleDbCommand CreateCommand() { return new OleDbCommand(this); }
    }

    public class OleDbParameterCollection
    {
        internal readonly List<object> Values = new List<object>();

        // OleDb binds parameters by position: the name is not used.
        public void AddWithValue(string parameterName, object value) { Values.Add(value); }
    }

    public class OleDbCommand
    {
        readonly OleDbConnection _conn;
        public string CommandText { get; set; }
        public OleDbParameterCollection Parameters { get; } = new OleDbParameterCollection();

        internal OleDbCommand(OleDbConnection conn) { _conn = conn; }

        SqliteCommand Make()
        {
            var cmd = _conn.Db.CreateCommand();
            cmd.CommandText = CommandText;
            foreach (var v in Parameters.Values)
                cmd.Parameters.Add(new SqliteParameter { Value = v });
            return cmd;
        }

        public int ExecuteNonQuery()
        {
            lock (_conn) using (var cmd = Make()) return cmd.ExecuteNonQuery();
        }

        public OleDbDataReader ExecuteReader()
        {
            lock (_conn) return new OleDbDataReader(_conn, Make().ExecuteReader());
        }
    }

    public class OleDbDataReader
    {
        readonly OleDbConnection _conn;
        readonly SqliteDataReader _r;

        internal OleDbDataReader(OleDbConnection conn, SqliteDataReader r) { _conn = conn; _r = r; }

        public bool Read() { lock (_conn) return _r.Read(); }

        public object this[string name] { get { lock (_conn) return _r[name]; } }

        public void Close() { lock (_conn) _r.Close(); }
    }
}
