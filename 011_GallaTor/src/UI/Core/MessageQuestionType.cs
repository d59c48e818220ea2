/*
 * Button sets for a question message, numbered from 0 for Ok to 5 for RetryCancel.
 */
namespace GallaTor.UI.Core
{
    public enum MessageQuestionType
    {
        Ok = 0,
        OkCancel = 1,
        AbortRetryIgnore = 2,
        YesNoCancel = 3,
        YesNo = 4,
        RetryCancel = 5
    }
}
