using System;
using System.IO.Abstractions;


/// <summary>
/// Provides behaviors describing the calling program
/// </summary>
namespace GallaTor.Config;

/// <summary>
/// Informations on the current program
/// </summary>
public interface IProgramInfo
	{
	/// <summary>
	/// Gets the compilation date of the binary program
	/// </summary>
	DateTime? CompileDate { get; }


	/// <summary>
	/// Gets the compilation date of the binary program in UTC time
	/// </summary>
	DateTime? CompileDateUtc { get; }


	/// <summary>
	/// Gets the executable containing program source code
	/// </summary>
	IFileInfo? ExecutingFile { get; }


	/// <summary>
	/// Gets the directory of the program
	/// </summary>
	IDirectoryInfo? Location { get; }


	/// <summary>
	/// Gets the name of the program
	/// </summary>
	string? Name { get; }


	/// <summary>
	/// Gets the semantic version of the program
	/// </summary>
	string? ExeSemanticVersion { get; }


	/// <summary>
	/// Gets the version of the program
	/// </summary>
	Version? ExeVersion { get; }


	/// <summary>
	/// Gets the program architecture
	/// </summary>
	ProcessorArchitecture Architecture { get; }


	/// <summary>
	/// Gets the program architecture shortened name
	/// </summary>
	string ArchitectureName { get; }
	}
