using System;
using System.IO;
using GallaTor.Extensions;

namespace GallaTor.Objets.Editions;

/// <summary>
/// Only the open/close lifecycle is present: opening loads the template named by LoadingDocuments
/// handlers, closing marks the document closed.
/// </summary>
[Obsolete("Ne pas utiliser : développement non terminé")]
public abstract class BaseWordOpenXmlDocument<TEntity> : BaseWordDocument<TEntity, Office.OpenXml.WordDocument> where TEntity : Core.BaseEntity
{
    #region Événement

    /// <summary>
    /// Handlers must set TemplateFileName before the open proceeds; with no handler or an empty
    /// name, opening throws.
    /// </summary>
    public event EventHandler<LoadingDocumentsOpenXmlEventArgs>? LoadingDocuments;

    /// <summary>Événement OnLoadingDocuments</summary>
    /// <param name="e">Arguments de l'événement <see cref="EventArgs"/></param>
    protected virtual void OnLoadingDocuments(LoadingDocumentsOpenXmlEventArgs e)
    {
        LoadingDocuments?.Invoke(this, e);
    }

    #endregion

    #region Ouverture et fermeture

    protected BaseWordOpenXmlDocument(int nombreExemplaires) : base(nombreExemplaires)
    {
    }

    /// <summary>Événemenet OnDocumentOpening, chargement des données </summary>
    /// <param name="e">Paramètre de l'événement</param>
    /// <exception cref="InvalidOperationException">Fichier à ouvrir non trouvé</exception>
    protected override void OnDocumentOpening(EventArgs e)
    {
        // The base step runs first, so the template is resolved and state changes only after it
        // has completed.
        base.OnDocumentOpening(e);

        // A fresh argument object per opening, so each open starts with an empty file name and
        // UseData false.
        LoadingDocumentsOpenXmlEventArgs emp = new();
        OnLoadingDocuments(emp);

        string msg;
        // Empty and null names are rejected before any file system check.
        if (string.IsNullOrEmpty(emp.TemplateFileName))
        {
            msg = CB_Objets_Editions.BaseWordOpenXmlDocument_OnDocumentOpening_NoFileFoundForModel.ToFormatInvariant(GetType().ToString());
            throw new InvalidOperationException(msg);
        }

        // The file must exist now; a missing file throws instead of leaving a half-opened
        // document.
        if (File.Exists(emp.TemplateFileName))
        {
            // DocumentFileName is set only once the file is known to exist.
            DocumentFileName = emp.TemplateFileName;
            SetOpenXmlWordDocument(new FileInfo(emp.TemplateFileName), emp.UseData);
        }
        else
        {
            msg = CB_Objets_Editions.BaseWordOpenXmlDocument_OnDocumentOpening_FileNotFound.ToFormatInvariant(emp.TemplateFileName, GetType().ToString());
            throw new InvalidOperationException(msg);
        }

        // WaitingData state is set before OnDocumentOpened, so handlers of that event already see the
        // document as opened.
        SetState(DocumentState.WaitingData);

        OnDocumentOpened(EventArgs.Empty);
    }

    /// <summary>Événement OnDocumentClosing</summary>
    /// <param name="e">Paramètre de l'événement <see cref="EventArgs.Empty"/></param>
    protected override void OnDocumentClosing(EventArgs e)
    {
        // The received argument is not forwarded; the base always gets EventArgs.Empty.
        base.OnDocumentClosing(EventArgs.Empty);

        // State becomes Closed before OnDocumentClosed is raised.
        SetState(DocumentState.Closed);

        OnDocumentClosed(EventArgs.Empty);
    }

    #endregion
}
