using System;
using System.Collections.Generic;
using GallaTor.Domain.Primitives;

namespace GallaTor.Hosting;

///<summary>
/// Ce type permet de représenter une erreur récupérable à l'exécution de l'application.
///</summary>
public class RuntimeError
{
    ///<summary>
    /// Initialiseur.
    ///</summary>
    protected RuntimeError(
        string title,
        string message,
        string detailledMessage,
        List<Erreur> errors)
    {
        Title = title;
        Message = message;
        Errors = errors;
        DetailledMessage = detailledMessage;
    }

    ///<summary>
    /// Titre de l'erreur.
    ///</summary>
    public string Title { get; }

    /// <summary>
    /// Message de l'erreur.
    /// </summary>
    public string Message { get; }

    /// <summary>
    /// Message Détaillé
    /// </summary>
    public string DetailledMessage { get; }

    ///<summary>
    /// Liste des erreurs associées à cette erreur.
    ///</summary>
    public List<Erreur> Errors { get; }

    ///<summary>
    /// Crée une instance à partir d'un type dérivé d'erreur.
    ///</summary>
    public static RuntimeError FromError(Erreur error)
    {
        // A null error throws before any member is read.
        ArgumentNullException.ThrowIfNull(error);
        var errors = new List<Erreur>()
        {
            error
        };
        // The code of the error becomes the title and its ToString output becomes the detailed
        // message.
        return new RuntimeError(error.Code, error.Message, error.ToString(), errors);
    }
}
