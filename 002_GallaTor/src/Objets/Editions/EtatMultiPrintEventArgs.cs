using System;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Informations lors de l'impression d'une page en mode multi-page
    /// </summary>
    public sealed class EtatMultiPrintEventArgs : EventArgs
    {
        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        public EtatMultiPrintEventArgs()
        {
            //Par défaut, on suppose qu'il reste encore des éléments à imprimer
            HasMoreElements = true;
            //et que l'on a encore rien imprimé
            NombreElementsTraites = 0;
        }

        /// <summary>
        /// Indique qu'il reste encore des éléments à imprimer
        /// </summary>
        public bool HasMoreElements
        {
            get;
            set;
        }

        /// <summary>
        /// Nombre d'éléments traités
        /// </summary>
        public int NombreElementsTraites { get; private set; }

        /// <summary>
        /// Met à jour le nombre total d'éléments imprimés
        /// </summary>
        /// <param name="nb">nouvelle valeur du nombre d'éléments imprimés</param>
        internal void MajNombreElementsTraites(int nb)
        {
            // This replaces the count rather than adding to it, so callers must pass the running
            // total, not the number of elements on the current page.
            this.NombreElementsTraites = nb;
        }
    }
}
