/*
 * Bit flags for permissions; FullControl combines the six bits from 1 to 32, giving 63, and leaves
 * Special out.
 */
using System;

namespace GallaTor.Security
{

    [Flags]
    public enum PermissionMode
    {
        None = 0,
        Access = 1,
        Visualisation = 2,
        Execution = 4,
        Ajout = 8,
        Modification = 16,
        Suppression = 32,
        FullControl = Access | Visualisation | Execution | Ajout | Modification | Suppression,
        Special = 64
    }
}
