/*
 * Adapts the generic DBWorker base to Oracle by splitting a connection string into its data
 * source, user, password and a leftover suffix. When the base asks, it supplies OracleConnection
 * and OracleDataAdapter instances. It also exposes overloads typed on OracleParameter that pass
 * everything to the base methods of the same name. The constructor and the ProcessConnectionString
 * override both run the same private parser, so either path sets DataSource, the credentials and
 * ComplementChaineConnexion the same way. BuildConnectionString writes the three-key form that
 * this parser reads back.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Oracle.ManagedDataAccess.Client;
using System.Data.Common;
using GallaTor.Extensions;
using GallaTor.Data.Common;
using System.Data;

namespace GallaTor.Data.Oracle
{
	/// <summary>
	/// Abstract, so a concrete subclass supplies the database-specific work while this class fixes
	/// the database type to Oracle and handles connection-string parsing and the Oracle provider
	/// objects.
	/// </summary>
	public abstract class OracleWorker : DBWorker
	{
		/// <summary>
		/// Parses the string into key/value pairs with the ParseConnectionString extension. Each of
		/// the three known keys is moved out of the dictionary into its own property, and a missing
		/// key yields an empty string rather than leaving the old value in place.
		/// </summary>
		private void Local_ProcessConnectionString(string sChaineConnexion)
		{
			Dictionary<string, string> _keysByValue;
			StringBuilder sb;

			_keysByValue = sChaineConnexion.ParseConnectionString();

			if(_keysByValue.ContainsKey("Data Source"))
			{
				DataSource = _keysByValue["Data Source"];
				// Removing the key keeps it out of the rebuilt complement below, so the data
				// source is not written twice.
				_keysByValue.Remove("Data Source");
			}
			else
				DataSource = string.Empty;

			if(_keysByValue.ContainsKey("User Id"))
			{
				SetUser(_keysByValue["User Id"]);
				// The user goes through SetUser, not a property on this class, so the base holds
				// the credential.
				_keysByValue.Remove("User Id");
			}
			else
				SetUser(string.Empty);

			if(_keysByValue.ContainsKey("Password"))
			{
				SetPassword(_keysByValue["Password"]);
				_keysByValue.Remove("Password");
			}
			else
				SetPassword(string.Empty);

			// Whatever the parser returned beyond the three known keys is rebuilt here, with each
			// pair prefixed by ";". For example, pairs Data Source=db, User Id=u, Password=p,
			// Pooling=false leave only Pooling, giving ";Pooling=false".
			sb = new StringBuilder();
			foreach(KeyValuePair<string, string> pair in _keysByValue)
			{
				// Pairs with an empty key are skipped so no bare "=value" fragment enters the
				// complement.
				if(!String.IsNullOrEmpty(pair.Key))
					sb.Append(";" + pair.Key + "=" + pair.Value);
			}

			// Empty when only the three known keys were present. Otherwise it starts with ";" and
			// can be appended directly to a string that ends without a separator.
			ComplementChaineConnexion = sb.ToString();
		}

		/// <summary>
		/// The base constructor runs before this body, so it receives the string before the empty
		/// check below. That check rejects both null and "" with ArgumentNullException.
		/// </summary>
		protected OracleWorker(string sChaineConnexion, string sDatabaseName, string schema) :
			base(DatabaseTypeEnum.Oracle, sChaineConnexion, 60, sDatabaseName, schema)
		{
			if (String.IsNullOrEmpty(sChaineConnexion))
				throw new ArgumentNullException("sChaineConnexion");

			Local_ProcessConnectionString(sChaineConnexion);
		}


		/// <summary>
		/// Applies the same null-or-empty guard as the constructor, then reuses the shared parser
		/// so every parsing path produces identical properties.
		/// </summary>
		protected override void ProcessConnectionString(string sChaineConnexion)
		{
			if (String.IsNullOrEmpty(sChaineConnexion))
				throw new ArgumentNullException("sChaineConnexion");

			Local_ProcessConnectionString(sChaineConnexion);
		}

		/// <summary>
		/// Sealed so subclasses cannot swap the provider. The connection is built from the string
		/// carried in the event args, not from ChaineConnexion.
		/// </summary>
		protected sealed override void OnDBConnectionNeeded(DBWorker.DBConnectionInitializationEventArgs e)
		{
			if (e == null)
				throw new ArgumentNullException("e");

			// The connection is only constructed here; nothing in this method opens it.
			e.Connection = new OracleConnection(e.ConnectionString);
		}

		protected sealed override void OnDBDataAdapterNeeded(DBWorker.DBDataAdapterInitializationEventArgs e)
		{
			if (e == null)
				throw new ArgumentNullException("e");

			// The adapter is created without any command; this method sets nothing else on it.
			e.DataAdapter = new OracleDataAdapter();
		}

		/// <summary>
		/// Each read creates a new, unopened OracleConnection from ChaineConnexion, so the caller
		/// owns it and must dispose it.
		/// </summary>
		public OracleConnection Connexion
		{
			get { return new OracleConnection(ChaineConnexion); }
		}

		/// <summary>
		/// Set only by the parser; holds "" when the connection string had no Data Source key.
		/// </summary>
		public string DataSource
		{
			get; private set;
		}

		/// <summary>
		/// The connection-string options other than data source, user and password, kept in their
		/// original key=value form.
		/// </summary>
		public string ComplementChaineConnexion
		{
			get; private set;
		}

		/// <summary>
		/// This overload and the ones below narrow the parameter type to OracleParameter and pass
		/// every argument to the base method of the same name without change. Overloads without a
		/// timeout call the base overloads that also lack one.
		/// </summary>
		public object ExecuteScalar(CommandType eCommandType, string sCommandText, int iTimeout, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteScalar(eCommandType, sCommandText, iTimeout, oCommandParameters);
		}
		public object ExecuteScalar(CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteScalar(eCommandType, sCommandText, oCommandParameters);
		}
		public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, oCommandParameters);
		}
		public QueryResult ExecuteNonQueryNotTransactionnal(CommandType eCommandType, string sCommandText, int iTimeout, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteNonQueryNotTransactionnal(eCommandType, sCommandText, iTimeout, oCommandParameters);
		}
		public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteNonQuery(eCommandType, sCommandText, oCommandParameters);
		}
		public QueryResult ExecuteNonQuery(CommandType eCommandType, string sCommandText, int iTimeout, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteNonQuery(eCommandType, sCommandText, iTimeout, oCommandParameters);
		}
		public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteReader(eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
		}
		public QueryResult ExecuteReader(CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteReader(eCommandType, sCommandText, pOnRead, oCommandParameters);
		}
		public DataSet GetDataSet(CommandType eCommandType, string sCommandText, int iTimeOut, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataSet(eCommandType, sCommandText, iTimeOut, oCommandParameters);
		}
		public DataSet GetDataSet(CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataSet(eCommandType, sCommandText, oCommandParameters);
		}
		public DataTable GetDataTable(CommandType eCommandType, string sCommandText, int iTimeOut, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataTable(eCommandType, sCommandText, iTimeOut, oCommandParameters);
		}
		public DataTable GetDataTable(CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataTable(eCommandType, sCommandText, oCommandParameters);
		}
		public DataRow GetDataRow(CommandType eCommandType, string sCommandText, int iTimeOut, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataRow(eCommandType, sCommandText, iTimeOut, oCommandParameters);
		}
		public DataRow GetDataRow(CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataRow(eCommandType, sCommandText, oCommandParameters);
		}


		/// <summary>
		/// Same set of wrappers as above, with an extra DataProcessingEventArgs handler passed
		/// through as the first argument to the matching base overload.
		/// </summary>
		public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteScalar(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
		}
		public object ExecuteScalar(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteScalar(handler, eCommandType, sCommandText, oCommandParameters);
		}
		public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, oCommandParameters);
		}
		public QueryResult ExecuteNonQueryNotTransactionnal(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteNonQueryNotTransactionnal(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
		}
		public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteNonQuery(handler, eCommandType, sCommandText, oCommandParameters);
		}
		public QueryResult ExecuteNonQuery(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteNonQuery(handler, eCommandType, sCommandText, iTimeout, oCommandParameters);
		}
		public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeout, Predicate<DbDataReader> pOnRead, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteReader(handler, eCommandType, sCommandText, iTimeout, pOnRead, oCommandParameters);
		}
		public QueryResult ExecuteReader(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, Predicate<DbDataReader> pOnRead, params OracleParameter[] oCommandParameters)
		{
			return base.ExecuteReader(handler, eCommandType, sCommandText, pOnRead, oCommandParameters);
		}
		public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataSet(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
		}
		public DataSet GetDataSet(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataSet(handler, eCommandType, sCommandText, oCommandParameters);
		}
		public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataTable(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
		}
		public DataTable GetDataTable(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataTable(handler, eCommandType, sCommandText, oCommandParameters);
		}
		public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, int iTimeOut, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataRow(handler, eCommandType, sCommandText, iTimeOut, oCommandParameters);
		}
		public DataRow GetDataRow(EventHandler<DataProcessingEventArgs> handler, CommandType eCommandType, string sCommandText, params OracleParameter[] oCommandParameters)
		{
			return base.GetDataRow(handler, eCommandType, sCommandText, oCommandParameters);
		}


		/// <summary>
		/// Concatenates the values as given, with no quoting. For example, ("db", "u", "p") gives
		/// "Data Source=db;User Id=u;Password=p;", which the parser splits back into the three
		/// properties with an empty complement.
		/// </summary>
		public static string BuildConnectionString(string sDataSource, string sUser, string sPwd) =>
			"Data Source=" + sDataSource + ";User Id=" + sUser + ";Password=" + sPwd + ";";
	}
}
