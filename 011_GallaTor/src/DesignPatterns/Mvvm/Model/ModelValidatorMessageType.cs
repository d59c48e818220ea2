/// <summary>
/// Provides resource which describe the type of message about model validation
/// </summary>
namespace GallaTor.DesignPatterns.Mvvm.Model;

/// <summary>
/// Types of result based an context validation
/// </summary>
public enum ModelValidatorMessageType
	{
	/// <summary>
	/// Passed
	/// </summary>
	Passed,

	/// <summary>
	/// Incomplete properties
	/// </summary>
	Incomplete,

	/// <summary>
	/// Non valid
	/// </summary>
	NonValid,

	/// <summary>
	/// Impossible to delete
	/// </summary>
	ImpossibleToDelete,

	/// <summary>
	/// The Uid already exists
	/// </summary>
	UidExists
	}
