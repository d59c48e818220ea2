using System;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Informations fournies aux événements associés au chargement d'un modèle
    /// </summary>
    public sealed class InitializingEtatEventArgs : EventArgs
    {
        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        /// <param name="etat">valeur à modifier dans l'événement demandeur</param>
        public InitializingEtatEventArgs(BaseEtat etat)
        {
            // The setter is public, so a handler may swap in a more specific state; the caller
            // should read Etat back after raising the event. A null value is accepted.
            this.Etat = etat;
        }

        /// <summary>
        /// Etat à traiter
        /// </summary>
        public BaseEtat Etat
        {
            get;
            set;
        }
    }
}
