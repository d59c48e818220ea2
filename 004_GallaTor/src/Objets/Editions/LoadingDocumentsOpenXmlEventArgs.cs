using System;

namespace GallaTor.Objets.Editions;

/// <summary>Argument pour le chargement du modèle OpenXML</summary>
public sealed class LoadingDocumentsOpenXmlEventArgs : EventArgs
{
    /// <summary>
    /// Defaults give an empty template name and no data loading unless a handler sets them.
    /// </summary>
    public LoadingDocumentsOpenXmlEventArgs()
    {
        // Left empty, the opening code treats it as no template and throws.
        TemplateFileName = string.Empty;
        // Passed as is when the template is loaded.
        UseData = false;
    }

    /// <summary>Nom du fichier modèle</summary>
    public string TemplateFileName { get; set; }

    /// <summary>Indicateur de chargement des données</summary>
    public bool UseData { get; set; }
}
