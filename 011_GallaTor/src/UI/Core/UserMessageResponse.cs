/*
 * Answer to a message, with Ok through No numbered 1 to 7 and None as zero.
 */
namespace GallaTor.UI.Core
{
    public enum UserMessageResponse
    {
        None = 0,
        Ok = 1,
        Cancel = 2,
        Abort = 3,
        Retry = 4,
        Ignore = 5,
        Yes = 6,
        No = 7
    }
}
