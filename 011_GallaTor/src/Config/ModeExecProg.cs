/// <summary>
/// Defines available types of execution mode of programs
/// </summary>
namespace GallaTor.Config;

/// <summary>
/// Types of program execution mode
/// </summary>
public enum ModeExecProg
	{
	/// <summary>
	/// Pre production (for test purpose)
	/// </summary>
	PreProduction = 1,

	/// <summary>
	/// Production
	/// </summary>
	Production = 2
	}
