namespace GallaTor.Data
{
    /// <summary>
    /// Information relative au résultat d'une requête.
    /// </summary>
    public sealed class QueryResult
    {
        /// <summary>
        /// Constructeur de l'objet contenant les données.
        /// </summary>
        /// <param name="nbEnr">
        /// Nombre d'enregistrements traités par la requête SQL.
        /// </param>
        public QueryResult(int nbEnr)
        {
            // A negative count signals failure, e.g. -1 gives Success false and NbRecords 0. Zero
            // records is still a success.
            if (nbEnr < 0)
            {
                // Cas d'erreur
                NbRecords = 0;
                Success = false;
                return;
            }

            // Si le processus de requête est correct...
            NbRecords = nbEnr;
            Success = true;
        }

        /// <summary>
        /// Indique les enregistrements récupérés par la base de données.
        /// </summary>
        public bool Success { get; private set; }

        /// <summary>
        /// Nombre d'enregistrements traités par la requête.
        /// </summary>
        public int NbRecords { get; private set; }
    }
}
