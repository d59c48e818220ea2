namespace GallaTor.Objets.Core
{
    //Remplace l'IEntityCollection historique
    /// <summary>
    /// Représente n'importe quelle entité générique du framework (ex: UpdatableDataEntity ou DataEntity)
    /// </summary>
    public interface IEntity
    {
        /// <summary>
        /// Retourne l'identifiant de l'objet
        /// </summary>
        string ObjectId { get; }

        /// <summary>
        /// Retourne ou défini si cet objet est sélectionné
        /// </summary>
        bool Selected { get; set; }

        /// <summary>
        /// Retourne le type et l'ID sous le format "NomType[ID]"
        /// </summary>
        string LibelleObjectTypeAndId { get; }

        /// <summary>
        /// Retourne le générateur (parent) de cette instance. Valeur retournée null s'il n'y a pas d'instance parent
        /// </summary>
        object Parent { get; set; }

        #region > Fonctions Données Métier

        /// <summary>
        /// Retourne ou défini le type de l'entité métier
        /// </summary>
        string TypeEntiteMetier { get; }

        /// <summary>
        /// Retourne l'identité métier 
        /// </summary>
        string IdentiteEntiteMetier { get; }

        /// <summary>
        /// Retourne le couple type/nom de l'entité métier
        /// </summary>
        string EntiteMetier { get; }

        #endregion

        /// <summary>
        /// *** 2.7.0 / backcompatibility
        /// </summary>
        object Tag { get; set; } //Tag non sérialisé et donc non perpétué d'une application à l'autre
    }
}
