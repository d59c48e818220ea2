using System;
using System.Diagnostics;
using System.IO.Abstractions;
using System.Reflection;
using GallaTor.Core;


/// <summary>
/// Provide informations on the calling program
/// </summary>
namespace GallaTor.Config;

/// <summary>
/// Holds informations on the current program
/// </summary>
public sealed class ProgramInfo : IProgramInfo
	{
	private readonly Assembly? _innerAssembly;
	private readonly FileSystem _fileSystem;
	private readonly ProcessModule? _mainModule;


	/// <summary>
	/// Initializes a new instance of ProgramInfo
	/// </summary>
	public ProgramInfo ()
		{
		// Under a unit test this assembly is used instead of the entry assembly.
		_innerAssembly = UnitTestDetector.IsInUnitTest ? Assembly.GetExecutingAssembly() : Assembly.GetEntryAssembly();
		_fileSystem = new FileSystem();

		_mainModule = Process.GetCurrentProcess().MainModule;
		}


	/// <summary>
	/// Gets the name of the program
	/// </summary>
	public string? Name => _innerAssembly?.GetName()?.Name;


	/// <summary>
	/// Gets the full path name of the executable containing program source code
	/// </summary>
	public IFileInfo? ExecutingFile => _mainModule is not null ? _fileSystem.FileInfo.New(_mainModule.FileName) : null;


	/// <summary>
	/// Gets the full path of the program
	/// </summary>
	public IDirectoryInfo? Location {
		get {
			if (_innerAssembly is null)
				return null;

			// Location is empty for assemblies that have no file on disk, and then null is
			// returned.
			string? s = _innerAssembly.Location;
			if (string.IsNullOrEmpty(s))
				return null;

			string? dirName = _fileSystem.Path.GetDirectoryName(s);
			return dirName is null ? null : _fileSystem.DirectoryInfo.New(dirName);
			}
		}


	/// <summary>
	/// Gets the version of the program's assembly
	/// </summary>
	public Version? ExeVersion {
		get {
			if (_innerAssembly is null)
				return null;

			AssemblyName an = _innerAssembly.GetName();
			return an.Version;
			}
		}


	/// <summary>
	/// Gets the Semantic version of the program, filled in the build process
	/// </summary>
	public string? ExeSemanticVersion {
		get {
			if (_innerAssembly is null)
				return null;

			AssemblySemVerAttribute? att = _innerAssembly.GetCustomAttribute<AssemblySemVerAttribute>();
			// A missing attribute gives the text "x.x.x.x", not null. Null only means there is no
			// assembly.
			return att is null ? "x.x.x.x" : att.SemVer;
			}
		}


	/// <summary>
	/// Gets the compilation date of the binary program, filled in the build process
	/// </summary>
	public DateTime? CompileDate {
		get {
			if (_innerAssembly is null)
				return null;

			AssemblyBuildDateAttribute? att = _innerAssembly.GetCustomAttribute<AssemblyBuildDateAttribute>();
			// A missing attribute gives default(DateTime), not null. So CompileDate is null only
			// when there is no assembly.
			return att?.BuildDate ?? default;
			}
		}

	/// <summary>
	/// Gets the compilation date of the binary program in UTC time, filled in the build process
	/// </summary>
	public DateTime? CompileDateUtc {
		get {
			DateTime? localTime = CompileDate;
			// The build date is read as local time of the machine running the code. The UTC value
			// therefore depends on that machine's time zone.
			return localTime.HasValue ? TimeZoneInfo.ConvertTimeToUtc(localTime.Value, TimeZoneInfo.Local) : null;
			}
		}


	/// <summary>
	/// Compilation architecture
	/// </summary>
	public ProcessorArchitecture Architecture =>
		Environment.Is64BitProcess ? ProcessorArchitecture.Bit64 : ProcessorArchitecture.Bit32;


	/// <summary>
	/// Program architecture shortend name
	/// </summary>
	public string ArchitectureName => Environment.Is64BitProcess ? "x64" : "x86";
	}
