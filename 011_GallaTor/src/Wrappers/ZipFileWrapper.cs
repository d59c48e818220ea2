/*
 * Wraps one zip file reached through System.IO.Abstractions and uses that file's own file system
 * for every operation. CreateArchiveFromFile replaces any existing archive with one holding a
 * single entry named after the source file. ExtractToDirectory writes each file entry into the
 * destination by its bare name.
 */
using System;
using System.IO;
using System.IO.Abstractions;
using System.IO.Compression;


namespace GallaTor.Wrappers;


/// <summary>
/// Zip File Wrapper.
/// </summary>
public class ZipFileWrapper
  {
  #region Ctor

  /// <summary>
  /// Wrapper around the given zip file.
  /// </summary>
  public ZipFileWrapper(System.IO.Abstractions.IFileInfo zipFile)
    {
    _fileSystem = zipFile.FileSystem;
    _zipFile = zipFile;
    }
  #endregion Ctor

  #region Method

  public void CreateArchiveFromFile(System.IO.Abstractions.IFileInfo file)
    {
    // Refresh reloads the cached state, so Exists reflects the disk now.
    _zipFile.Refresh();

    // Deleting first makes the Update-mode archive start empty instead of adding to old entries.
    if (_zipFile.Exists)
      _zipFile.Delete();

    using(FileSystemStream zipFileStream = _zipFile.Open(FileMode.OpenOrCreate))
      {
      using ZipArchive zipArchive = new ZipArchive(zipFileStream, ZipArchiveMode.Update);
      ZipArchiveEntry entry = zipArchive.CreateEntry(file.Name);

      using(FileSystemStream fileToAddInZipStream = file.OpenRead())
        {
        fileToAddInZipStream.CopyTo(entry.Open());

        zipFileStream.Flush();
        }
      }
    }


  public void ExtractToDirectory(System.IO.Abstractions.IDirectoryInfo destDir)
    {
    IPath path = _fileSystem.Path;

    using(FileSystemStream zipFileStream = _zipFile.Open(FileMode.Open))
      {
      using ZipArchive zipArchive = new ZipArchive(zipFileStream, ZipArchiveMode.Read);

      foreach (ZipArchiveEntry entry in zipArchive.Entries)
        {
        // An entry with an empty Name is a folder entry, so it has nothing to extract.
        if (string.IsNullOrEmpty(entry.Name))
          continue;

        using Stream entryStream = entry.Open();

        // Only the entry's file name is used, so entries from subfolders land directly in destDir.
        string path2 = path.Combine(destDir.FullName, entry.Name);

        using (FileSystemStream fileToAddInZipStream = _fileSystem.File.Create(path2))
          {
          entryStream.CopyTo(fileToAddInZipStream);

          fileToAddInZipStream.Flush();
          }
        }
      }
    }
  #endregion Method

  #region Variable membres

  private readonly IFileSystem _fileSystem;
  private readonly System.IO.Abstractions.IFileInfo _zipFile;

  #endregion Variable membres
  }
