using System;

namespace GallaTor.Office.Interop;

/// <summary>Arguments d'événement d'un document Office</summary>
public sealed class DocumentEventArgs : EventArgs
{
    /// <summary>Constructeur</summary>
    /// <param name="fileName">Nom complet du fichier du document</param>
    public DocumentEventArgs(string fileName)
    {
        FileName = fileName;
    }

    /// <summary>Nom complet du fichier du document</summary>
    public string FileName { get; private set; }
}
