using System;

namespace GallaTor.Office;

/// <summary>Interface pour les document Word</summary>
public interface IWordDocument : IDisposable
{
    /// <summary>Imprimer le document</summary>
    /// <param name="printerName">Nom de l'imprimante</param>
    /// <exception cref="ArgumentNullException"><paramref name="printerName"/> est null</exception>
    void PrintOut(string printerName);

    /// <summary>Enregistrer sous</summary>
    /// <param name="fileName">Nom du fichier</param>
    /// <exception cref="ArgumentNullException"><paramref name="fileName"/> est null</exception>
    void SaveAs(string fileName);

    /// <summary>Exporter sous format Pdf</summary>
    /// <param name="fileName">Nom du fichier destination</param>
    /// <exception cref="ArgumentNullException"><paramref name="fileName"/> est null</exception>
    void ExportAsPdf(string fileName);
}
