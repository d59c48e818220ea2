using System.Collections.Generic;
using System.IO;
using System.IO.Abstractions;
using System.Linq;

using Microsoft.Extensions.FileSystemGlobbing;

using GallaTor.Extensions;
using GallaTor.Update;



namespace GallaTor.Update;


/// <summary>
/// Compares the installed files with the published list to plan an update.
/// </summary>
public sealed class UpdateHelper
  {
  #region Methods

  /// <summary>
  /// List all the application files in the filesystem
  /// </summary>
  /// <param name="appRootDirectory">Root directory of the application</param>
  /// <param name="excludePatterns">Patterns to exclude</param>
  public static IEnumerable<ApplicationFile> ListApplicationFiles(IDirectoryInfo appRootDirectory, List<string> excludePatterns)
    {
    // A null exclude list is allowed and means nothing is excluded.
    ArgumentNullException.ThrowIfNull(appRootDirectory);

    FileSystem fs = new FileSystem();

    Matcher matcher = new Matcher();
    // "**" includes every file in every subfolder before the exclusions are applied.
    matcher.AddInclude("**");
    if (excludePatterns != null)
      matcher.AddExcludePatterns(excludePatterns);

    List<ApplicationFile> appFiles = new List<ApplicationFile>();

    // The globbing library needs a real DirectoryInfo, so matching always runs on the physical
    // disk whatever file system appRootDirectory comes from.
    Microsoft.Extensions.FileSystemGlobbing.Abstractions.DirectoryInfoWrapper directoryInfoWrapper = new(new DirectoryInfo(appRootDirectory.FullName));
    Microsoft.Extensions.FileSystemGlobbing.PatternMatchingResult result = matcher.Execute(directoryInfoWrapper);

    if (result == null || result.Files.Any() == false) return appFiles;

    foreach ( Microsoft.Extensions.FileSystemGlobbing.FilePatternMatch filePatternMatch in result.Files )
      {
      // Match paths are relative to the root, so they are joined back to it.
      IFileInfo fileInfo = fs.FileInfo.New(fs.Path.Combine(appRootDirectory.FullName, filePatternMatch.Path));
      appFiles.Add(new ApplicationFile(fileInfo, appRootDirectory));
      }

    return appFiles;
    }


  /// <summary>
  /// Build the list of instructions needed.
  /// </summary>
  /// <param name="currentAppFiles">List of application files</param>
  /// <param name="publishedFiles">List of AppFiles from the server</param>
  public static IEnumerable<UpdateFileInstruction> BuildUpdates(IEnumerable<IApplicationFile> currentAppFiles, IEnumerable<IApplicationFile> publishedFiles)
    {
    ArgumentNullException.ThrowIfNull(currentAppFiles);
    ArgumentNullException.ThrowIfNull(publishedFiles);

    Dictionary<int, IApplicationFile> oldAppFilesDictionary = new();
    // Add throws if two local files give the same key.
    foreach ( IApplicationFile f in currentAppFiles ) oldAppFilesDictionary.Add(f.ComputeKey(), f);

    List<UpdateFileInstruction> instructions = new List<UpdateFileInstruction>();
    foreach ( IApplicationFile serverFile in publishedFiles )
      {
      int key = serverFile.ComputeKey();
      oldAppFilesDictionary.TryGetValue(key, out var oldAppFile);

      if (oldAppFile == null)
        {
        // This file does not exist in oldAppFiles, so it is a new file
        instructions.Add(UpdateFileInstruction.CreateOrUpdate(serverFile));
        }
      else
        {
        if (oldAppFile.IsSameAs(serverFile) == false) instructions.Add(UpdateFileInstruction.CreateOrUpdate(serverFile)); // Files are different
        // A matched local file is removed so that only files unknown to the server remain for
        // deletion.
        oldAppFilesDictionary.Remove(key);
        }
      }

    // Remaining files are to be deleted
    foreach ( IApplicationFile oldAppFile in oldAppFilesDictionary.Values )
      {
      instructions.Add(UpdateFileInstruction.Delete(oldAppFile));
      }

    return instructions;
    }

  #endregion Methods
  }
