/*
 * Flags-marked enums for database update actions and model data states, each starting with None at
 * 0.
 */
using System;

namespace GallaTor.Model
{
    [Flags]
    public enum DBUpdateActions
    {
        None = 0,
        Ignore = 1,
        Add = 2,
        Modify = 3,
        Delete = 4
    }

    [Flags]
    public enum ModelDataStates
    {
        None = 0,
        Unchanged = 1,
        Detached = 2,
        Modified = 3,
        Deleted = 4
    }
}
