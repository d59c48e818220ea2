using System;
using System.IO.Abstractions;
using Microsoft.Extensions.Logging;


/// <summary>
/// Provide methods to load .env file
/// </summary>
namespace GallaTor.Config;

/// <summary>
/// Static class for .env file management
/// </summary>
public static class DotEnv
{
	/// <summary>
	/// Search and load if any .env file at the specified directory path
	/// </summary>
	/// <param name="envFile">.env file</param>
	/// <returns>true if the file is found and imported, false otherwise</returns>
	public static bool Load (IFileInfo envFile)
		{ return Load(envFile, null); }

	/// <summary>
	/// Search and load if any .env file at the specified directory path
	/// </summary>
	/// <param name="envFile">.env file</param>
	/// <param name="logger">The optional logger</param>
	/// <returns>true if the file is found and imported, false otherwise</returns>
	public static bool Load (IFileInfo envFile, ILogger? logger)
		{
		// A null file is a caller error and throws, while a missing file only returns false.
		ArgumentNullException.ThrowIfNull(envFile);

		if (! envFile.Exists)
			{
			// A missing file is not an error, so the caller decides whether it matters.
			logger?.LogWarning("No .env file found in application base directory");
			return false;
			}

		if ((logger is not null) && logger.IsEnabled(LogLevel.Information))
			logger.LogInformation("Found .env file at : {Path}", envFile.FullName);

		// Load it
		IFileSystem fs = envFile.FileSystem;
		// ReadLines streams the file, so variables are set one line at a time as it is read.
		foreach (string sLine in fs.File.ReadLines(envFile.FullName))
			{
			// Empty pieces are dropped, so "KEY=" gives one part and is skipped. Only the first
			// "=" splits, so "A=B=C" gives the key "A" and the value "B=C". Only lines with one
			// key and one value are used.
			string[] aParts = sLine.Split('=', 2, StringSplitOptions.RemoveEmptyEntries);

			if (aParts.Length == 2)
				{
				if ((logger is not null) && logger.IsEnabled(LogLevel.Debug))
					logger.LogDebug("Loaded from .env : {Part0}", aParts[0]);

				// This sets the variable for the whole process and replaces any value already
				// there.
				Environment.SetEnvironmentVariable(aParts[0], aParts[1]);
				}
			}
		return true;
		}


	/// <summary>
	/// Search and load if any .env file at the current directory path
	/// </summary>
	/// <returns>true if the file is found and imported, false otherwise</returns>
	public static bool LoadEnvInCurrentDirectory ()
		{ return LoadEnvInCurrentDirectory(null); }


	/// <summary>
	/// Search and load if any .env file at the current directory path
	/// </summary>
	/// <param name="logger">The optional logger</param>
	/// <returns>true if the file is found and imported, false otherwise</returns>
	public static bool LoadEnvInCurrentDirectory (ILogger? logger)
		{
		logger?.LogInformation("Search and load .env file if exists in application directory");

		// Get full path of .env file
		IFileSystem fs = new FileSystem();
		// The file is looked up next to the application binaries, not in the working directory.
		string path = AppDomain.CurrentDomain.BaseDirectory;
		string envFile = fs.Path.Combine(path, ".env");
		IFileInfo envFileInfo = fs.FileInfo.New(envFile);

		if ((logger is not null) && logger.IsEnabled(LogLevel.Debug))
			logger.LogDebug("Searching .env file at : {Path}", envFileInfo.FullName);

		return Load(envFileInfo, logger);
		}
	}
