// Stand-in: Oracle.ManagedDataAccess.Client.OracleParameter, an NpgsqlParameter (see OracleConnection).
using Npgsql;

namespace Oracle.ManagedDataAccess.Client;

/// <summary>
/// Unlike ODP.NET's class, it has no OracleDbType, and Npgsql maps the types.
/// </summary>
public class OracleParameter : NpgsqlParameter
{
    public OracleParameter() { }

    public OracleParameter(string parameterName, object value) : base(parameterName, value) { }
}
