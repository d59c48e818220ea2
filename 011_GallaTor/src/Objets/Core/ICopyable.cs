/*
 * Contract returning a copy typed as T, where T must derive from SerializableObject.
 */
namespace GallaTor.Objets.Core
{
    public interface ICopyable<T> where T : SerializableObject
    {
        T Copy();
    }
}
