namespace GallaTor.Domain.Primitives
{
    /// <summary>
    /// Décrit l'environnement selon lequel l'instance est exécutée
    /// </summary>
    public interface IEnvironmentInfo
    {
        /// <summary>
        /// Nom de l'environnement
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Nom d'affichage de l'environnement
        /// </summary>
        public string DisplayName { get; set; }
    }
}
