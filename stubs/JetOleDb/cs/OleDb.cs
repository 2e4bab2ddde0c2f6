// Stand-in for System.Data.OleDb (Jet provider) for C# parts: OleDbConnection, OleDbCommand,
// OleDbDataReader and OleDbException, opening the SQLite file at the "Data Source" path of the Jet
// connection string through the ADODB stand-in (which translates the Jet SQL). Linked as source (a
// class in the part's own sources wins over System.Data's); the part references stubs/ADODB.
// The Visual Basic parts link the fuller stand-in in the folder above.
using System.Collections;
using System.Data;
using System.Data.Common;
using System.Runtime.InteropServices;

namespace System.Data.OleDb
{
	/// <summary>
	/// Opens the SQLite file named by the Data Source key of the connection string through an ADODB
	/// connection, and reads query results forward through an ADODB recordset wrapped in the data
	/// reader. A connection counts as open exactly while it holds that ADODB connection, and COM
	/// errors from opening either one are rethrown as OleDbException.
	/// </summary>
	public sealed class OleDbConnection : DbConnection
	{
		string connString = "";
		internal ADODB.Connection Ado;

		public OleDbConnection() { }

		public OleDbConnection(string connectionString) { connString = connectionString ?? ""; }

		public override string ConnectionString
		{
			get { return connString; }
			set { connString = value ?? ""; }
		}

		public override string DataSource
		{
			get
			{
				var b = new DbConnectionStringBuilder();
				b.ConnectionString = connString;
				object v;
				return b.TryGetValue("Data Source", out v) ? v.ToString() : "";
			}
		}

		public override string Database { get { return ""; } }
		public override string ServerVersion { get { return "04.00.0000"; } }
		public override ConnectionState State { get { return Ado == null ? ConnectionState.Closed : ConnectionState.Open; } }

		public override void Open()
		{
			if (Ado != null) throw new InvalidOperationException("The connection was not closed. The connection's current state is open.");
			if (DataSource == "") throw new InvalidOperationException("The ConnectionString property has not been initialized.");
			var c = new ADODB.Connection();
			try
			{
				c.Open(connString);
			}
			catch (COMException ex)
			{
				throw new OleDbException(ex.Message);
			}
			Ado = c;
		}

		public override void Close()
		{
			if (Ado == null) return;
			Ado.Close();
			Ado = null;
		}

		public override void ChangeDatabase(string databaseName) { throw new NotSupportedException(); }
		protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) { throw new NotSupportedException(); }
		protected override DbCommand CreateDbCommand() { return new OleDbCommand("", this); }
	}

	public sealed class OleDbCommand : DbCommand
	{
		OleDbConnection conn;

		public OleDbCommand() { CommandText = ""; }

		public OleDbCommand(string cmdText, OleDbConnection connection) { CommandText = cmdText ?? ""; conn = connection; }

		public override string CommandText { get; set; }
		public override int CommandTimeout { get; set; }
		public override CommandType CommandType { get; set; }
		public override bool DesignTimeVisible { get; set; }
		public override UpdateRowSource UpdatedRowSource { get; set; }

		public new OleDbConnection Connection
		{
			get { return conn; }
			set { conn = value; }
		}

		protected override DbConnection DbConnection
		{
			get { return conn; }
			set { conn = (OleDbConnection)value; }
		}

		protected override DbParameterCollection DbParameterCollection { get { throw new NotSupportedException(); } }
		protected override DbTransaction DbTransaction { get; set; }

		public new OleDbDataReader ExecuteReader()
		{
			if (conn == null || conn.Ado == null) throw new InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.");
			var rs = new ADODB.Recordset();
			try
			{
				rs.Open(CommandText, conn.Ado);
			}
			catch (COMException ex)
			{
				throw new OleDbException(ex.Message);
			}
			return new OleDbDataReader(rs);
		}

		/// <summary>
		/// The CommandBehavior is ignored, so a flag such as CloseConnection has no effect here,
		/// unlike the real provider.
		/// </summary>
		protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) { return ExecuteReader(); }
		/// <summary>
		/// ExecuteNonQuery and ExecuteScalar throw here, unlike the real OleDbCommand, which runs
		/// the statement; parameters and transactions are likewise unsupported.
		/// </summary>
		public override int ExecuteNonQuery() { throw new NotSupportedException(); }
		public override object ExecuteScalar() { throw new NotSupportedException(); }
		public override void Cancel() { }
		public override void Prepare() { }
		protected override DbParameter CreateDbParameter() { throw new NotSupportedException(); }
	}

	/// <summary>Reads the rows of the recordset forward, with values and field types as Jet gives them.</summary>
	public sealed class OleDbDataReader : DbDataReader
	{
		readonly ADODB.Recordset rs;
		bool started, closed;

		internal OleDbDataReader(ADODB.Recordset recordset) { rs = recordset; }

		public override bool Read()
		{
			if (started && !rs.EOF) rs.MoveNext();
			started = true;
			return !rs.EOF;
		}

		public override int FieldCount { get { return rs.Fields.Count; } }
		public override string GetName(int ordinal) { return rs.Fields[ordinal].Name; }

		public override Type GetFieldType(int ordinal)
		{
			switch (rs.Fields[ordinal].Type)
			{
				case ADODB.DataTypeEnum.adSmallInt: return typeof(short);
				case ADODB.DataTypeEnum.adInteger: return typeof(int);
				case ADODB.DataTypeEnum.adSingle: return typeof(float);
				case ADODB.DataTypeEnum.adDouble: return typeof(double);
				case ADODB.DataTypeEnum.adCurrency:
				case ADODB.DataTypeEnum.adNumeric: return typeof(decimal);
				case ADODB.DataTypeEnum.adDate: return typeof(DateTime);
				case ADODB.DataTypeEnum.adBoolean: return typeof(bool);
				case ADODB.DataTypeEnum.adUnsignedTinyInt: return typeof(byte);
				case ADODB.DataTypeEnum.adGUID: return typeof(Guid);
				case ADODB.DataTypeEnum.adBinary:
				case ADODB.DataTypeEnum.adLongVarBinary: return typeof(byte[]);
				default: return typeof(string);
			}
		}

		public override int GetOrdinal(string name)
		{
			for (int i = 0; i < FieldCount; i++)
				if (string.Equals(GetName(i), name, StringComparison.OrdinalIgnoreCase)) return i;
			throw new IndexOutOfRangeException(name);
		}

		public override object GetValue(int ordinal) { return rs.Fields[ordinal].Value ?? DBNull.Value; }
		public override object this[int ordinal] { get { return GetValue(ordinal); } }
		public override object this[string name] { get { return GetValue(GetOrdinal(name)); } }
		public override bool IsDBNull(int ordinal) { return GetValue(ordinal) is DBNull; }

		public override int GetValues(object[] values)
		{
			int n = Math.Min(values.Length, FieldCount);
			for (int i = 0; i < n; i++) values[i] = GetValue(i);
			return n;
		}

		public override void Close()
		{
			if (closed) return;
			closed = true;
			rs.Close();
		}

		public override bool IsClosed { get { return closed; } }
		public override bool HasRows { get { return rs.RecordCount > 0; } }
		public override int Depth { get { return 0; } }
		public override int RecordsAffected { get { return -1; } }
		public override bool NextResult() { return false; }
		public override string GetDataTypeName(int ordinal) { return GetFieldType(ordinal).Name; }
		public override IEnumerator GetEnumerator() { return new DbEnumerator(this); }
		public override bool GetBoolean(int ordinal) { return Convert.ToBoolean(GetValue(ordinal)); }
		public override byte GetByte(int ordinal) { return Convert.ToByte(GetValue(ordinal)); }
		/// <summary>
		/// GetBytes and GetChars throw here, while the real reader copies chunks of a binary or
		/// text field.
		/// </summary>
		public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length) { throw new NotSupportedException(); }
		public override char GetChar(int ordinal) { return Convert.ToChar(GetValue(ordinal)); }
		public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length) { throw new NotSupportedException(); }
		public override DateTime GetDateTime(int ordinal) { return Convert.ToDateTime(GetValue(ordinal)); }
		public override decimal GetDecimal(int ordinal) { return Convert.ToDecimal(GetValue(ordinal)); }
		public override double GetDouble(int ordinal) { return Convert.ToDouble(GetValue(ordinal)); }
		public override float GetFloat(int ordinal) { return Convert.ToSingle(GetValue(ordinal)); }
		public override Guid GetGuid(int ordinal) { return (Guid)GetValue(ordinal); }
		public override short GetInt16(int ordinal) { return Convert.ToInt16(GetValue(ordinal)); }
		public override int GetInt32(int ordinal) { return Convert.ToInt32(GetValue(ordinal)); }
		public override long GetInt64(int ordinal) { return Convert.ToInt64(GetValue(ordinal)); }
		public override string GetString(int ordinal) { return (string)GetValue(ordinal); }
	}

	public sealed class OleDbException : DbException
	{
		internal OleDbException(string message) : base(message) { HResult = unchecked((int)0x80004005); }
	}
}
