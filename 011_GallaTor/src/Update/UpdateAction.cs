namespace GallaTor.Update
{
    public enum UpdateAction
    {
        /// <summary>
        /// Téléchargement du fichier indiqué
        /// </summary>
        Dowload = 0,

        /// <summary>
        /// Suppression du fichier indique
        /// </summary>
        Delete = 1
    }
}
