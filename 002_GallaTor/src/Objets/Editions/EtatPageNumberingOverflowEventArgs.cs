using System;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Informations à fournir lors du dépassement de la numérotation des pages
    /// </summary>
    public sealed class EtatPageNumberingOverflowEventArgs : EventArgs
    {
        /// <summary>
        /// Both values are stored as given, with no range check, so PageCourante may exceed
        /// TotalPages.
        /// </summary>
        public EtatPageNumberingOverflowEventArgs(int pageCourante, int totalPages)
        {
            this.PageCourante = pageCourante;
            this.TotalPages = totalPages;
        }

        /// <summary>
        /// Numero de page courante
        /// </summary>
        public int PageCourante
        {
            get;
            private set;
        }

        /// <summary>
        /// Nombre total de page du document évalué
        /// </summary>
        public int TotalPages
        {
            get;
            private set;
        }
    }
}
