// Stand-in: Oracle.ManagedDataAccess.Client.OracleDataAdapter; DbDataAdapter fills through the OracleCommand it is given.
using System.Data.Common;

namespace Oracle.ManagedDataAccess.Client;

public sealed class OracleDataAdapter : DbDataAdapter
{
}
