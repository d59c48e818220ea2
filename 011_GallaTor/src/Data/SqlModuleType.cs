/// <summary>
/// Provides enumeration for sql module type
/// </summary>
namespace GallaTor.Data;

/// <summary>
/// Defines available type of sql (SqlServer TSQL) element
/// </summary>
public enum SqlModuleType
	{
	/// <summary>
	/// Indefinite type
	/// </summary>
	NonDefini,

	/// <summary>
	/// Stored procedure
	/// </summary>
	ProcedureStockee,

	/// <summary>
	/// View
	/// </summary>
	Vue,

	/// <summary>
	/// Function
	/// </summary>
	Fonction
	}
