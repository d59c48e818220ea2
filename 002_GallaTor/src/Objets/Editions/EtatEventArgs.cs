using System;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Informations lors de l'accés aux charactéristiques d'un état
    /// </summary>
    public sealed class EtatEventArgs : EventArgs
    {
        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        /// <param name="etat">état d'origine</param>
        public EtatEventArgs(BaseEtat etat)
        {
            // A null state is rejected here, so handlers can read Etat without checking it.
            this.Etat = etat ?? throw new ArgumentNullException("etat");
        }

        /// <summary>
        /// Etat relatif aux évènements
        /// </summary>
        public BaseEtat Etat
        {
            get;
            private set;
        }

        /// <summary>
        /// Indique que le traitement a été réalisé / pris en compte
        /// </summary>
        public bool Handled
        {
            // Starts false; a handler sets it to report that it has already dealt with the state.
            get;
            set;
        }
    }
}
