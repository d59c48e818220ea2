using System;
using System.IO;

namespace GallaTor.Objets.Editions;
/// <summary>Interface pour l'édition des documents word</summary>
public interface IWordEditionDocument
{
    /// <summary>Enregistrer sous un format word (docx ou doc)</summary>
    /// <param name="file">Nom du fichier destination</param>
    /// <exception cref="ArgumentNullException"><paramref name="file"/> est null</exception>
    void SaveAsWordFile(FileInfo file);
}
