// A stand-in for SQL Server's System.Data.SqlClient, holding only what GroupPopulator calls. It hands
// the work on to SQLite: a connection string's Initial Catalog names the file <catalog>.db in the
// current folder, which must already exist, and the table hint "with (nolock)" is dropped.
using System.Data.Common;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace System.Data.SqlClient
{
	public class SqlConnection
	{
		internal readonly SqliteConnection Sqlite;

		public SqlConnection(string connectionString)
		{
			var catalog = new DbConnectionStringBuilder { ConnectionString = connectionString }["Initial Catalog"];
			Sqlite = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = catalog + ".db", Mode = SqliteOpenMode.ReadWrite }.ToString());
		}

		public void Open() => Sqlite.Open();

		public void Close() => Sqlite.Close();
	}

	public class SqlCommand
	{
		private readonly SqliteCommand command;

		public SqlCommand(string cmdText, SqlConnection connection)
		{
			command = new SqliteCommand(Regex.Replace(cmdText, @"\s+with\s*\(\s*nolock\s*\)", "", RegexOptions.IgnoreCase), connection.Sqlite);
		}

		public SqlDataReader ExecuteReader() => new SqlDataReader(command.ExecuteReader());
	}

	public class SqlDataReader
	{
		private readonly SqliteDataReader reader;

		internal SqlDataReader(SqliteDataReader reader) => this.reader = reader;

		public bool Read() => reader.Read();

		public int GetValues(object[] values) => reader.GetValues(values);

		public void Close() => reader.Close();
	}
}
