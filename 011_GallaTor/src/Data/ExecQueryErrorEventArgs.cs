using System;
using System.Data;

namespace GallaTor.Data
{
    /// <summary>
    /// Informations relatives à l'événement d'erreur sur le traitement d'une requête.
    /// </summary>
    public sealed class ExecQueryErrorEventArgs : EventArgs
    {
        /// <summary>
        /// Constructeur de l'objet contenant les données.
        /// </summary>
        public ExecQueryErrorEventArgs(CommandType typeCommande, string commandText, Exception except, Guid processUniqueId)
        {
            // The values are stored exactly as given. None are checked here, so the command text
            // and the exception may be null.
            TypeCommande = typeCommande;
            CommandText = commandText;
            DBException = except;
            // Same identifier as the one carried by the other events of that query.
            ProcessUniqueId = processUniqueId;
        }

        /// <summary>
        /// Type de la requête lancée.
        /// </summary>
        public CommandType TypeCommande { get; private set; }

        /// <summary>
        /// Requête ayant généré une erreur.
        /// </summary>
        public string CommandText { get; private set; }

        /// <summary>
        /// Exception mise en cause dans le processus d'exécution de la requête.
        /// </summary>
        public Exception DBException { get; private set; }

        /// <summary>
        /// Identifiant unique de la requête.
        /// </summary>
        public Guid ProcessUniqueId { get; private set; }
    }
}
