namespace GallaTor.Core;

/// <summary>
/// Classe intermédiaire pour convertir un objet qui hérite d'un autre objet vers une instance de type valeur
/// </summary>
/// <typeparam name="T">Le type de l'objet à convertir</typeparam>
public class ObjectConverter<T> where T : class
{
    /// <summary>
    /// Constructeur de la classe ObjectConverter
    /// </summary>
    /// <param name="value"></param>
    public ObjectConverter(T value) => Value = value;

    /// <summary>
    /// La valeur converti en type T
    /// </summary>
    public T Value { get; private set; }
}
