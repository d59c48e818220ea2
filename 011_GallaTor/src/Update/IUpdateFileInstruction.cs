namespace GallaTor.Update
{
    public interface IUpdateFileInstruction
    {
        /// <summary>
        /// Récupère l'action à effectuer portant sur le fichier visé.
        /// </summary>
        UpdateAction Action { get; }

        /// <summary>
        /// L'identifiant du fichier
        /// </summary>
        int FileId { get; }

        string CheminRelatif { get; }

        string NomFichier { get; }

        string Extension { get; }
    }
}
