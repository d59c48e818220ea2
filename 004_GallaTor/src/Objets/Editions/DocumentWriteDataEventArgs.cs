using System;

namespace GallaTor.Objets.Editions;

/// <summary>Argument d'événement d'écriture des données </summary>
/// <typeparam name="TEntity">Type de l'entité principale</typeparam>
/// <typeparam name="TDocument">Type du document</typeparam>
/// <seealso cref="DocumentWriteDataEventArgs{TEntity, TDocument}"/>
public sealed class DocumentWriteDataEventArgs<TEntity, TDocument> : EventArgs where TEntity : Core.BaseEntity
{
    #region Constructeur

    /// <summary>Constructeur</summary>
    /// <param name="dataEntity">Entité de l'objet métier</param>
    /// <param name="document">Document</param>
    /// <exception cref="ArgumentNullException"><paramref name="dataEntity"/> ou <paramref name="document"/> est null</exception>
    public DocumentWriteDataEventArgs(TEntity dataEntity, TDocument document)
    {
        // Single-argument form: always EditInitiale, with both history references left null.
        if (document is null)
            throw new ArgumentNullException(nameof(document));

        //Mode d'édition : édition initiale
        ModeEdition = ModeEditionDocument.EditInitiale;

        //Entité 
        DataEntity = dataEntity ?? throw new ArgumentNullException(nameof(dataEntity));
        Document = document;
        // Neither history is given here, so readers must expect null for both.
        EditHistoView = null;
        EditHisto = null;

        // Handled and Cancel both start false; handlers may set either.
        Handled = false;
        Cancel = false;
    }

    /// <summary>Constructeur</summary>
    /// <param name="dataEntity">Entité de l'objet métier</param>
    /// <param name="document">Document</param>
    /// <param name="histoView">Vue sur un historique d'édition</param>
    /// <exception cref="ArgumentNullException"><paramref name="dataEntity"/> ou <paramref name="document"/> ou <paramref name="histoView"/> est null</exception>
    public DocumentWriteDataEventArgs(TEntity dataEntity, TDocument document, IEditHistoView histoView)
    {
        // Reprint form: the view is required because the mode is derived from its Rang.
        if (document is null)
            throw new ArgumentNullException(nameof(document));

        // Checked before use, since Rang is read on the next statement.
        if (histoView is null)
            throw new ArgumentNullException(nameof(histoView));

        //Mode d'édition : cas de la relance
        ModeEdition = histoView.Rang == 0 ? ModeEditionDocument.ReeditionEditInitiale : ModeEditionDocument.ReeditionRelance;

        //Entité 
        DataEntity = dataEntity ?? throw new ArgumentNullException(nameof(dataEntity));
        // Only EditHistoView is set in this form; EditHisto stays null.
        Document = document;
        EditHistoView = histoView;
        EditHisto = null;

        // Flags reset as in the other forms.
        Handled = false;
        Cancel = false;
    }

    /// <summary>Constructeur</summary>
    /// <param name="dataEntity">Entité de l'objet métier</param>
    /// <param name="document">Document</param>
    /// <param name="editHisto">Edition historisé entité <see cref="Core.BaseEntity"/></param>
    /// <exception cref="ArgumentNullException"><paramref name="dataEntity"/> ou <paramref name="document"/> ou <paramref name="editHisto"/> est null</exception>
    public DocumentWriteDataEventArgs(TEntity dataEntity, TDocument document, IEditHisto editHisto)
    {
        // Reminder form: always Relance, carrying the stored edition in EditHisto.
        if (document is null)
            throw new ArgumentNullException(nameof(document));

        //Mode d'édition : duplicata
        ModeEdition = ModeEditionDocument.Relance;

        //Entité
        DataEntity = dataEntity ?? throw new ArgumentNullException(nameof(dataEntity));
        // EditHistoView stays null; only EditHisto is given here.
        Document = document;
        EditHistoView = null;
        // A null editHisto throws here, after DataEntity was already checked.
        EditHisto = editHisto ?? throw new ArgumentNullException(nameof(editHisto));

        // Flags start false as in every form.
        Handled = false;
        Cancel = false;
    }

    /// <summary>Mode d'édition du document</summary>
    /// <remarks>Indiquer le mode d'édition du document
    ///		<see cref="ModeEditionDocument.EditInitiale"/>, en écriture initiale des données
    ///		<see cref="ModeEditionDocument.ReeditionEditInitiale"/>, dans une simple relance
    ///		<see cref="ModeEditionDocument.ReeditionRelance"/>, dans une cycle de relance (IsFirstEdit = falses)
    ///		<see cref="ModeEditionDocument.Relance"/> en impression de duplicata
    ///	</remarks>
    public ModeEditionDocument ModeEdition { get; private set; }

    #endregion

    #region Valeur de retour

    /// <summary>Entité principale à utilisée pour l'écriture</summary>
    public TEntity DataEntity { get; private set; }

    /// <summary>Document de l'édition</summary>
    public TDocument Document { get; private set; }

    /// <summary>Vue sur l'historique d'édition</summary>
    public IEditHistoView? EditHistoView { get; private set; }

    /// <summary>Edition historisé entité <see cref="IEditHisto"/></summary>
    public IEditHisto? EditHisto { get; private set; }

    /// <summary>Evenement déjà traité</summary>
    public bool Handled { get; set; }

    /// <summary>Annuler l'impression de l'édition</summary>
    public bool Cancel { get; set; }

    /// <summary>Editon en cours dans un cycle de relance</summary>
    public bool IsReedition => ModeEdition == ModeEditionDocument.ReeditionEditInitiale || ModeEdition == ModeEditionDocument.ReeditionRelance;

    /// <summary>Edition en cours ax'impression de la lettre d'accompagnement</summary>
    public bool IsEditionInitiale => ModeEdition == ModeEditionDocument.EditInitiale || ModeEdition == ModeEditionDocument.ReeditionEditInitiale;

    /// <summary>Edition d'une relance</summary>
    public bool IsRelance => ModeEdition == ModeEditionDocument.Relance || ModeEdition == ModeEditionDocument.ReeditionRelance;

    #endregion
}
