using GallaTor.Extensions;

namespace GallaTor.Objets.Core;

// ReSharper disable once InconsistentNaming : Le nom de la classe correspond à l'entité de base servant à créer des entités
// héritées, comme une famille d'objets.
/// <summary>
///     Contient des définitions d'objets stockés sous forme de donnée en mémoire plutôt qu'en classe.
/// </summary>
public class BaseLinkedObject
{
    /// <summary>
    /// Identity is the pair (Id, TypeObjet) together with the exact runtime type.
    /// </summary>
    protected BaseLinkedObject(int id, int type)
    {
        this.Id = id;
        this.TypeObjet = type;
    }

    /// <summary>
    ///     Id
    /// </summary>
    public int Id { get; set; }

    /// <summary>
    ///     Attribut permettant de déterminer le type de compteur.
    /// </summary>
    public int TypeObjet { get; set; }

    public static bool operator !=(BaseLinkedObject obj1, BaseLinkedObject obj2) => !Equals(obj1, obj2);

    public static bool operator ==(BaseLinkedObject obj1, BaseLinkedObject obj2) => Equals(obj1, obj2);

    /// <summary>
    ///     Détermine si deux objets sont égaux.
    /// </summary>
    /// <param name="obj">Objet à comparer.</param>
    /// <returns>True si les deux objets sont égaux, False sinon.</returns>
    public override bool Equals(object obj)
    {
        // An exact type match is required, so a derived instance never equals a base instance with
        // the same Id and TypeObjet.
        if (obj is null || this.GetType() != obj.GetType())
        {
            return false;
        }

        BaseLinkedObject objet = (BaseLinkedObject)obj;
        // Id and TypeObjet have public setters. Changing them after the object is stored in a hash
        // set or used as a dictionary key makes it unreachable there.
        return objet.Id == this.Id && objet.TypeObjet == this.TypeObjet;
    }

    /// <summary>
    ///     Retourne la valeur de hachage pour cette instance.
    /// </summary>
    /// <returns>Une valeur de hachage.</returns>
    public override int GetHashCode() => HashCode.Combine(this.Id, this.TypeObjet);

    /// <summary>
    ///     Retourne l'instance sous forme d'une chaîne de caractères.
    /// </summary>
    /// <returns>Une chaîne de caractères.</returns>
    public override string ToString() => "Type {0} / Id = {1}".ToFormatInvariant(this.TypeObjet, this.Id);

    /// <summary>
    ///     Valide l'état de l'instance de l'objet.
    /// </summary>
    /// <returns>True si l'objet est valide, False sinon.</returns>
    public virtual bool Validate()
    {
        // Both values zero is treated as a valid unset object.
        if (this.Id == 0 && this.TypeObjet == 0)
        {
            return true;
        }

        // Both values set is valid.
        if (this.Id != 0 && this.TypeObjet != 0)
        {
            return true;
        }

        // An Id without a TypeObjet is invalid.
        if (this.Id != 0 && this.TypeObjet == 0)
        {
            return false;
        }

        // Every remaining case, i.e. a TypeObjet without an Id, returns false.
        return this.Id != 0 || this.TypeObjet == 0 ? false : false;
    }
}
