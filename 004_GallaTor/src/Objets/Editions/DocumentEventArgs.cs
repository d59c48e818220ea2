using System;

namespace GallaTor.Objets.Editions;

/// <summary>Arguments d'événement de document</summary>
/// <typeparam name="TDocument"><see cref="BaseWordDocument{TEntity, TDocument}"/>type du document</typeparam>
public sealed class DocumentEventArgs<TDocument> : EventArgs
{
    #region Constructeur

    /// <summary>Constructeur</summary>
    /// <param name="document">Document</param>
    /// <exception cref="ArgumentNullException"><paramref name="document"/> est null</exception>
    public DocumentEventArgs(TDocument document)
    {
        // Compared with null rather than default, so for a value type the check never throws.
        if (document is null)
            throw new ArgumentNullException(nameof(document));

        Document = document;

        // Starts unhandled; a handler sets true so the current document does not take on the
        // action.
        Handled = false;
    }

    /// <summary>Document</summary>
    public TDocument Document { get; private set; }

    /// <summary>Evenement déjà traité</summary>
    /// <remarks>En liaison avec la classe <see cref="BaseWordDocument{TEntity,TDocument}"/>,
    /// si <c>>true</c>, le document courant ne prend pas en charge l'action.</remarks>
    public bool Handled { get; set; }

    #endregion
}
