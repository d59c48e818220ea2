namespace GallaTor.Extensions
{
    /// <summary>
    /// Engloble les extensions des objets BaseEntity du coeur de l'application (<see cref="GallaTor.Objets.Core.BaseEntity"/>).
    /// </summary>
    public static class BaseEntiyExtensions
    {
        /// <summary>
        /// Remplace le Guid de l'objet mentionné par la valeur passée en paramètre.
        /// </summary>
        /// <param name="entity">objet dont nous voulons changer le Guid</param>
        /// <param name="value">nouveau Guid de l'objet appelant</param>
        /// <returns>objet ainsi modifié</returns>
        public static GallaTor.Objets.Core.BaseEntity ReplaceObjectId(this GallaTor.Objets.Core.BaseEntity entity, System.Guid value)
        {
            //verification des paramètres, on quitte dans le cas ou l'entité ne contient pas de valeurs
            if (entity == null) { return null; }
            //remplacement du guid
            entity.ReplaceObjectId(value);
            //on renvoi l'objet
            return entity;
        }
    }
}
