/*
 * Sets where a form first appears; each English alias equals a French member, so ParentCenter and
 * CenterParent are both CentrerOwner.
 */
namespace GallaTor.Winforms.Core
{
    public enum InitialFormPosition
    {
        Defaut,

        CentrerOwner,

        CentrerMdiParent,

        CentrerEcran,

        // Noms anglais utilisés par les fenêtres de 006.
        None = Defaut,
        /// <summary>
        /// Both aliases have the same value as CentrerOwner, so one switch cannot use both of them
        /// as case labels.
        /// </summary>
        ParentCenter = CentrerOwner,
        CenterParent = CentrerOwner,
        CenterMdi = CentrerMdiParent,
        Center = CentrerEcran
    }
}
