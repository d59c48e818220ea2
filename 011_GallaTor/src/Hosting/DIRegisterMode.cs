/*
 * Dependency injection lifetimes numbered from 1, so zero matches no member.
 */
namespace GallaTor.Hosting
{
    public enum DIRegisterMode
    {
        Singleton = 1,
        Scoped = 2,
        Transient = 3
    }
}
