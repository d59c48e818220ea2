using System;

namespace GallaTor.Logging;

/// <summary>
/// Marque une propriété dont la valeur ne doit pas être écrite dans les logs : elle est remplacée
/// par <see cref="Remplacement"/> (voir <see cref="LoggingHelper"/>).
/// </summary>
[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
public sealed class HideInLogAttribute : Attribute
{
    public HideInLogAttribute() : this("********")
    {
    }

    public HideInLogAttribute(string remplacement)
    {
        Remplacement = remplacement;
    }

    /// <summary>
    /// Texte écrit à la place de la valeur.
    /// </summary>
    public string Remplacement { get; }
}
