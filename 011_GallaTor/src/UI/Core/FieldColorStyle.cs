using GallaTor.UI.Core;

namespace GallaTor.UI.Core
{
    public enum FieldColorStyle
    {
        /// <summary>
        /// L'état par DEFAUT est TOUJOURS regénéré, ne devient jamais un état particulier
        /// </summary>
        Defaut = 0,
        Vert = 1,
        Jaune = 2,
        Violet = 3,
        Rose = 4,
        Brun = 5,
        Gris = 6
    }
}
