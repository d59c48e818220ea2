namespace GallaTor.Objets.Security
{
    /// <summary>
    /// Pour la gestion de la sécurité applicative
    /// Dans le cas où on utilise la sécurité Windows, ne pas utiliser
    /// cette enum. Dans ce cas, pour connaître la liste des groupes
    /// existant, il suffit d'appeler la méthode
    /// SecurityControlerBase.GetListeRoles et récupérer la collection
    /// de chaînes de caractères retournée
    /// </summary>
    public enum TypeAutorisation
    {
        /// <summary>
        /// Pour repèrer une erreur dans le code
        /// </summary>
        NonDefini,
        /// <summary>
        /// Accès à la ressource (appli ou programme)
        /// </summary>
        Acces,
        /// <summary>
        /// Visualiser des données
        /// </summary>
        Visualisation,
        /// <summary>
        /// Accès – Quelques éléments peuvent être visualisés – Pas de droit de trt large, ajout ou suppression
        /// </summary>
        Execution,
        /// <summary>
        /// Accès – Ajouter et visualiser des données
        /// </summary>
        Ajout,
        /// <summary>
        /// Accès – Modifier tel ou tel champ
        /// </summary>
        Modification,
        /// <summary>
        /// Accès – Supprimer et visualiser des données
        /// </summary>
        Suppression
    }
}
