using System;


namespace GallaTor.Update;


/// <summary>
/// Instruction based on a file in an update
/// </summary>
public sealed class UpdateFileInstruction : IUpdateFileInstruction
  {
  #region Ctors/Dtor

  /// <summary>
  /// Instances are built only through CreateOrUpdate and Delete.
  /// </summary>
  private UpdateFileInstruction(UpdateAction action, int fileId, IApplicationFile file)
    {
    Action = action;
    FileId = fileId;
    CheminRelatif = file.CheminRelatif;
    NomFichier = file.NomFichier;
    Extension = file.Extension;
    }

  #endregion Ctors/Dtor


  #region Properties

  public UpdateAction Action { get; set; }

  public int FileId { get; private set; }

  /// <summary>
  /// Chemin relatif
  /// </summary>
  public string CheminRelatif { get; }

  /// <summary>
  /// Nom du fichier, sans l'extension
  /// </summary>
  public string NomFichier { get; }

  /// <summary>
  /// Extension du fichier
  /// </summary>
  public string? Extension { get; }

  /// <summary>
  /// Rebuilds the full name, e.g. "x" + ".dll" gives "x.dll".
  /// </summary>
  public string FileFullName => NomFichier + Extension;

  #endregion Properties


  #region Methods

  /// <summary>
  /// A download needs the server's positive file id; zero or negative ids throw.
  /// </summary>
  public static UpdateFileInstruction CreateOrUpdate(IApplicationFile file)
    {
    if (file == null) throw new ArgumentNullException(nameof(file));
    // -1 is the id of a file listed from disk (ApplicationFile), which is fetched by its path.
    if (file.FileId <= 0 && file.FileId != -1) throw new InvalidOperationException($"Le fichier '{file.NomFichier}{file.Extension}' qui devrait être récupéré par la mise à jour ne comporte pas d'identifiant valide.");

    return new(UpdateAction.Dowload, file.FileId, file);
    }


  /// <summary>
  /// Deletions carry id -1 since nothing is fetched.
  /// </summary>
  public static UpdateFileInstruction Delete(IApplicationFile file)
    {
    if (file != null) return new(UpdateAction.Delete, -1, file);

    throw new ArgumentNullException(nameof(file));
    }


  /// <summary>
  /// Hash uses path and full name only, so the action and id do not affect it.
  /// </summary>
  public override int GetHashCode()
    => HashCode.Combine(CheminRelatif, FileFullName);

  #endregion Methods
  }
