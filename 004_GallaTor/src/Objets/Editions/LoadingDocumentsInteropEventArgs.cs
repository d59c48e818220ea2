using System;

namespace GallaTor.Objets.Editions;

/// <summary>Argument pour le chargement du modèle Interop</summary>
public sealed class LoadingDocumentsInteropEventArgs : EventArgs
{
    /// <summary>
    /// Starts empty rather than null, so callers can test the name without a null check.
    /// </summary>
    public LoadingDocumentsInteropEventArgs()
    {
        // An empty name means no template was supplied.
        ModeleFileName = string.Empty;
    }

    /// <summary>Nom du fichier modèle</summary>
    public string ModeleFileName { get; set; }
}
