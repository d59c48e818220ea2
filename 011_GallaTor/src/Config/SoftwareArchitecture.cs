/// <summary>
/// Provides enumeration for processor architecture
/// </summary>
namespace GallaTor.Config;

/// <summary>
/// Defines types of processor architecture
/// </summary>
public enum SoftwareArchitecture
	{
	/// <summary>
	/// 32 bit processor
	/// </summary>
	Bit32 = 1,

	/// <summary>
	/// 64 bit processor
	/// </summary>
	Bit64,

	/// <summary>
	/// Unknown architecture
	/// </summary>
	Unknown = 0
	}
