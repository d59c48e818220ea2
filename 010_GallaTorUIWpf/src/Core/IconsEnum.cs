namespace GallaTor.UI.Wpf.Core // IconsEnum
{
    /// <summary>
    /// Standard icon identifiers; members after DangerJaune take consecutive values from 0 upward,
    /// so inserting a member in the middle shifts the numbers of all that follow and changes any
    /// stored or mapped values.
    /// </summary>
    public enum IconsEnum
    {
        /// <summary>Icone Danger Jaune
        /// </summary>
        DangerJaune = 0,

        /// <summary>Icone Danger Rouge
        /// </summary>
        DangerRouge,

        /// <summary>Icone Sablier
        /// </summary>
        Sablier,

        /// <summary>Icone Loupe
        /// </summary>
        Loupe,

        /// <summary>Icone Ok
        /// </summary>
        Ok,

        /// <summary>Icone Annuler
        /// </summary>
        Cancel,

        /// <summary>Icone Imprimer
        /// </summary>
        Imprime,

        /// <summary>Icone Traitement
        /// </summary>
        Processing,

        /// <summary>Icone Ajout
        /// </summary>
        Ajout,

        /// <summary>Icone Croix Rouge
        /// </summary>
        CroixRouge,

        /// <summary>
        /// Icone Disquette
        /// </summary>
        Disquette,

        /// <summary>
        /// Icone cadenas
        /// </summary>
        Cadenas,

        /// <summary>
        /// Icone Information
        /// </summary>
        Information,

        /// <summary>
        /// Icone Import
        /// </summary>
        Import,

        /// <summary>
        /// Icone Ouvrir
        /// </summary>
        Ouvrir,

        /// <summary>
        /// Icone Actualiser
        /// </summary>
        Actualiser,

        /// <summary>
        /// Fixed at 99, set apart from the consecutive range, so adding icons before it leaves its
        /// value unchanged as long as fewer than 99 precede it.
        /// </summary>
        NonDefini = 99

    }
}
