using System;
using System.IO.Abstractions;

using GallaTor.Core;
using GallaTor.Extensions;
using GallaTor.Update;


namespace GallaTor.Update;


/// <summary>
/// Fichier de l'application : peut provenir du serveur ou du répertoire où se trouve l'application.
/// </summary>
public sealed class ApplicationFile : IApplicationFile
  {
  #region Constructeurs

  /// <summary>
  /// Création d'un fichier applicatif
  /// </summary>
  /// <param name="fichier">Fichier</param>
  public ApplicationFile(IFileInfo fichier, IDirectoryInfo rootDirectory)
    {
    // The file must exist because the constructor reads its size, date and hash at once.
    if (fichier == null) throw new ArgumentNullException(nameof(fichier));
    if (rootDirectory == null) throw new ArgumentNullException(nameof(rootDirectory));

    if (fichier.Exists == false) throw new System.IO.FileNotFoundException($"Le fichier '{fichier.FullName}' n'existe pas dans le système de fichiers.");

    IFileSystem fileSystem = fichier.FileSystem;

    Extension = fichier.Extension;
    DateModif = fichier.LastWriteTime;
    Taille = fichier.Length;
    // Hashing reads the whole file, so building many instances is I/O heavy.
    Hash = fichier.ToHash(HashType.Sha256);

    // Path relative to the application root, e.g. root C:\App and file C:\App\bin\x.dll give
    // "bin".
    CheminRelatif = string.IsNullOrEmpty(fichier.DirectoryName) ? string.Empty : Path.GetRelativePath(rootDirectory.FullName, fichier.DirectoryName);

    // The name is stored without its extension, e.g. "x.dll" becomes "x" and ".dll".
    if (string.IsNullOrEmpty(Extension))
      NomFichier = fichier.Name;
    else
      NomFichier = fichier.Name.Replace(Extension ?? "", string.Empty);
    }
  #endregion Constructeurs


  #region Properties
  
  /// <summary>
  /// A local file never carries a server identifier, so it cannot itself be passed to
  /// CreateOrUpdate, which requires a positive id.
  /// </summary>
  public int FileId => -1;


  public string NomFichier { get; private set; }

  public string? Extension { get; private set; }

  /// <summary>
  /// Chemin relatif
  /// </summary>
  public string CheminRelatif { get; private set; }

  /// <summary>
  /// Taille du fichier en octets.
  /// </summary>
  public long Taille { get; private set; }

  public DateTime DateModif { get; private set; }

  /// <summary>
  /// Empreinte SHA-256 du fichier
  /// </summary>
  public string Hash { get; private set; }
  #endregion Properties
  }
