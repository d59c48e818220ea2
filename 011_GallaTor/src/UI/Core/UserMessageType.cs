/*
 * Kind of user message, numbered from 0 for Information to 4 for Exception.
 */
namespace GallaTor.UI.Core
{
    public enum UserMessageType
    {
        Information = 0,
        Warning = 1,
        Question = 2,
        Critical = 3,
        Exception = 4
    }
}
