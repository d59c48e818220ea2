namespace GallaTor.Objets.Editions
{
    using System.Drawing.Printing;

    /// <summary>
    /// Représente la base servant à construire un document d'état dont l'objectif est d'imprimer plusieurs
    /// exemplaires d'un élément dans un traitement continu sans pause d'impression possible pour l'opérateur.
    /// </summary>
    public abstract class BaseEtatMulti : BaseEtat
    {
        #region Abstract members        
        /// <summary>
        /// Méthode appelée lors de l'initialisation du traitement d'impression multiple.
        /// </summary>
        /// <param name="e">Les paramètres associés à l'initialisation du traitement d'impression multiple.</param>
        protected abstract void OnMultiPrintInitialize(EtatMultiPrintEventArgs e);

        /// <summary>
        /// Méthode appelée pour écrire le contenu du document qui doit être imprimé.
        /// </summary>
        /// <param name="e">Les paramètres d'impression multiple.</param>
        protected abstract void OnMultiPrintBeginElement(EtatMultiPrintEventArgs e);

        /// <summary>
        /// Méthode appelée lors de la fin du traitement d'impression d'un élément.
        /// </summary>
        /// <param name="e">Les paramètres associés à l'impression d'un élément, représenté par une position liée à la liste d'éléments en cours de traitement.</param>
        protected abstract void OnMultiPrintEndElement(EtatMultiPrintEventArgs e);

        /// <summary>
        /// Méthode appelée lors de la fin du traitement d'impression multiple.
        /// </summary>
        /// <param name="e">Les paramètres associés à la fin du traitement d'impression multiple.</param>
        protected abstract void OnMultiPrintTerminate(EtatMultiPrintEventArgs e);
        #endregion Abstract members

        #region Constructors
        /// <summary>
        /// Initialise un nouvelle instance de BaseEtatMulti.
        /// </summary>
        /// <param name="sNomDocument">Le nom du document attribué au travail d'impression.</param>
        /// <param name="bInitialeOrientationPaysage">Oriente le document sur la page (Portrait ou Paysage).</param>
        /// <param name="hBasPage">Hauteur du bord inférieur de la page en millimètres. Valeur null si non utilisé.</param>
        /// <param name="oMarges">Les marges de la page. Valeur null si non utilisé.</param>
        /// <param name="sImprimante">L'imprimante cible du traitement. Valeur null pour sélection de l'imprimante par défaut du système.</param>
        /// <param name="iNombreCopies">Le nombre d'exemplaires qui seront imprimés lors d'un appel à la méthode d'impression. Défaut = 1.</param>
        protected BaseEtatMulti(string sNomDocument, bool bInitialeOrientationPaysage, float hBasPage, Margins oMarges, string sImprimante, int iNombreCopies)
            : base(sNomDocument, bInitialeOrientationPaysage, hBasPage, oMarges, sImprimante, iNombreCopies)
        { }
        #endregion Constructors

        #region Public methods
        /// <summary>
        /// Imprime les états en gérant un processus d'impression multiple.
        /// </summary>
        public void ImprimerMultiples()
        {
            // The mode is set to Multiples only for the span of the loop and put back to NonDefini
            // at the end. If a callback or InnerImprimer throws, that reset is skipped and the
            // mode stays Multiples.
            MajModeTraitement(ModeTraitementEtat.Multiples);

            // Initialisation du traitement impression multiple
            var e = new EtatMultiPrintEventArgs();
            // The subclass must set HasMoreElements here; if it stays false the loop never runs,
            // and only the terminate step is called.
            OnMultiPrintInitialize(e);

            // Boucle sur tous les éléments à imprimer
            while (e.HasMoreElements)
            {
                // Déclenche l'évènement de début de traitement d'un élément
                OnMultiPrintBeginElement(e);

                // Imprime l'élément
                InnerImprimer();

                // The count is raised before the end callback, so the end callback sees the number
                // of elements printed so far, including the one just printed.
                e.MajNombreElementsTraites(e.NombreElementsTraites + 1);

                // Déclenche l'évènement de fin de traitement d'un élément
                OnMultiPrintEndElement(e);
            }

            // Déclence l'évènement de fin du traitement d'impression multiple
            OnMultiPrintTerminate(e);

            MajModeTraitement(ModeTraitementEtat.NonDefini);
        }
        #endregion Public methods
    }
}
