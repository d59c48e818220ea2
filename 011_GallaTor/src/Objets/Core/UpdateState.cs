/*
 * Progress of an update: not needed, waiting, succeeded or failed.
 */
namespace GallaTor.Objets.Core
{
    public enum UpdateState
    {
        NoUpdateNeeded,
        WaitingForUpdate,
        UpdateOk,
        UpdateError
    }
}
