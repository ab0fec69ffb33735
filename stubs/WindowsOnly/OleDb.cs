// Stand-in for Windows' OleDb provider with the Jet engine behind it, which Mono doesn't have (its
// OleDbConnection throws NotImplementedException). The SQL goes to SQLite through Mono.Data.Sqlite;
// the drive letter of "Data Source" stands for the folder that OLEDB_DRIVE names. Diamond Basic's
// tables are created when missing, and the file keeps its Access name. As Jet does, NOW() gives the
// time, and text put into a number column is read as a number in the user's culture ("1001,1" on a
// Danish system is 1001.1).
using System.Globalization;
using System.IO;
using System.Linq;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
	public sealed class OleDbConnection
	{
		private static readonly string[] Tables =
		{
			"T_Kunde (Kundenr TEXT, Mobilnr TEXT, Navn TEXT, Adresse TEXT, Nr TEXT, Postnr TEXT)",
			"T_Rute (Adresse TEXT, Postnr TEXT, Tilrute INTEGER, Erkørt INTEGER, Dato DATETIME, Online TEXT)",
			"T_Salg (ID NUMBER, Log TEXT, Dato DATETIME, Varenr TEXT, Varenavn TEXT, Antal NUMBER, Salgspris NUMBER, Beløb NUMBER, Dankort NUMBER, IntKreditkort NUMBER, KontoSalg NUMBER, Varekode TEXT, Medarbejder TEXT, Kunde TEXT, Bonnr TEXT, Mobilnr TEXT)",
		};

		internal SqliteConnection Sqlite;

		static OleDbConnection()
		{
			SqliteFunction.RegisterFunction(typeof(Now));
			SqliteFunction.RegisterFunction(typeof(JetNumber));
		}

		public string ConnectionString { get; set; }

		public void Open()
		{
			if (Sqlite != null)
			{
				throw new InvalidOperationException("The connection is already open.");
			}
			var builder = new Common.DbConnectionStringBuilder { ConnectionString = ConnectionString };
			string source = (string)builder["Data Source"];
			string file = Path.Combine(Environment.GetEnvironmentVariable("OLEDB_DRIVE") ?? "",
				source.Substring(source.IndexOf(':') + 1).Replace('\\', '/').TrimStart('/'));
			var connection = new SqliteConnection("Data Source=" + file);
			connection.Open();
			foreach (string table in Tables)
			{
				Execute(connection, "CREATE TABLE IF NOT EXISTS " + table);
				string name = table.Substring(0, table.IndexOf(' '));
				string[] numbers = table.Split('(', ',', ')').Select(c => c.Trim().Split(' '))
					.Where(c => c.Length == 2 && c[1] == "NUMBER").Select(c => c[0] + " = JET_NUMBER(" + c[0] + ")").ToArray();
				if (numbers.Length > 0)
				{
					Execute(connection, "CREATE TRIGGER IF NOT EXISTS " + name + "_Numbers AFTER INSERT ON " + name +
						" BEGIN UPDATE " + name + " SET " + string.Join(", ", numbers) + " WHERE rowid = NEW.rowid; END");
				}
			}
			Sqlite = connection;
		}

		public void Close()
		{
			if (Sqlite != null)
			{
				Sqlite.Dispose();
				Sqlite = null;
			}
		}

		private static void Execute(SqliteConnection connection, string sql)
		{
			using (var command = new SqliteCommand(sql, connection))
			{
				command.ExecuteNonQuery();
			}
		}

		[SqliteFunction(Name = "NOW", Arguments = 0, FuncType = FunctionType.Scalar)]
		private sealed class Now : SqliteFunction
		{
			public override object Invoke(object[] args)
			{
				return DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
			}
		}

		[SqliteFunction(Name = "JET_NUMBER", Arguments = 1, FuncType = FunctionType.Scalar)]
		private sealed class JetNumber : SqliteFunction
		{
			public override object Invoke(object[] args)
			{
				double number;
				var text = args[0] as string;
				if (text != null && double.TryParse(text, NumberStyles.Number, CultureInfo.CurrentCulture, out number))
				{
					return number;
				}
				return args[0];
			}
		}
	}

	public sealed class OleDbCommand
	{
		public OleDbConnection Connection { get; set; }

		public string CommandText { get; set; }

		public int ExecuteNonQuery()
		{
			using (var command = Create())
			{
				return command.ExecuteNonQuery();
			}
		}

		public OleDbDataReader ExecuteReader()
		{
			return new OleDbDataReader(Create().ExecuteReader());
		}

		private SqliteCommand Create()
		{
			if (Connection == null || Connection.Sqlite == null)
			{
				throw new InvalidOperationException("The command needs an open connection.");
			}
			return new SqliteCommand(CommandText, Connection.Sqlite);
		}
	}

	public sealed class OleDbDataReader
	{
		private readonly SqliteDataReader reader;

		internal OleDbDataReader(SqliteDataReader reader)
		{
			this.reader = reader;
		}

		public bool Read()
		{
			return reader.Read();
		}

		public void Close()
		{
			reader.Close();
		}
	}
}
