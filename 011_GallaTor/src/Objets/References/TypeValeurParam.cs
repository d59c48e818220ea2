namespace GallaTor.Objets.References
{
    /// <summary>
	/// Types de paramètres génériques des êtres (texte, nb, date)
	/// </summary>
    public enum TypeValeurParam
    {
        /// <summary>
		/// si référence d'un paramètre générique
		/// </summary>
        RefTexte = 0,

        /// <summary>
		/// si référence d'un paramètre générique
		/// </summary>
        RefDate = 1,

        /// <summary>
		/// si référence d'un paramètre générique
		/// </summary>
        RefNombre = 2
    }
}
