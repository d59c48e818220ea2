/// <summary>
/// Specifies a modifier that can be applied to a member of an object
/// </summary>
namespace GallaTor.Core;

/// <summary>
/// Enumeration of possible Access object modifiers
/// </summary>
public enum ObjectAccessModifiers
	{
	/// <summary>
	/// Public access is the most permissive access level. There are no restrictions on accessing
	/// public members.
	/// </summary>
	Public,

	/// <summary>
	/// Internal members are accessible only within the same assembly.
	/// </summary>
	Internal,

	/// <summary>
	/// Private access is the least permissive access level. Private members are accessible only within
	/// the body of the class or the struct in which they are declared.
	/// </summary>
	Private
	}
