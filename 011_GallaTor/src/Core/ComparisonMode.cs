/// <summary>
/// Define a comparison mode
/// </summary>
namespace GallaTor.Core;
/// <summary>
/// Enumarion of possible comparison operator
/// </summary>
public enum ComparisonMode
	{
	/// <summary>
	/// Strictly inferior
	/// </summary>
	SmallerThan,

	/// <summary>
	/// Inferior or equal
	/// </summary>
	SmallerOrEqual,

	/// <summary>
	/// Strictly equal
	/// </summary>
	Equals,

	/// <summary>
	/// Not equal
	/// </summary>
	NotEquals,

	/// <summary>
	/// Greater or equal
	/// </summary>
	GreaterOrEqual,

	/// <summary>
	/// Strickly greater
	/// </summary>
	GreaterThan
	}
