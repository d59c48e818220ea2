/// <summary>
/// Provides enumeration for processor architecture
/// </summary>
namespace GallaTor.Config;

/// <summary>
/// Defines types of processor architecture
/// </summary>
public enum ProcessorArchitecture
	{
	/// <summary>
	/// Unknown architecture
	/// </summary>
	Unknown,

	/// <summary>
	/// 32 bit processor
	/// </summary>
	Bit32,

	/// <summary>
	/// 64 bit processor
	/// </summary>
	Bit64,

	/// <summary>
	/// Itanium 64 bit processor
	/// </summary>
	Itanium64,

	/// <summary>
	/// Arm processor
	/// </summary>
	Arm
	}
