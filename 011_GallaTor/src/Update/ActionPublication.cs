using System;
using System.Collections.Specialized;
using System.Globalization;
using System.Text;

namespace GallaTor.Update
{
    /// <summary> Contient, après comparaison, la liste des fichiers à toucher. </summary>
    public sealed class ActionPublication
    {
        /// <summary> Initialisation en une seule étape </summary>
        public ActionPublication()
        {
            FichiersACharger = new StringCollection();
            FichiersASupprimer = new StringCollection();
        }

        /// <summary>Nom des fichiers à télécharger pour faire une mise à jour</summary>
        public StringCollection FichiersACharger { get; private set; }

        /// <summary> Nom des fichiers à charger en une seule ligne séparés par un ; </summary>
        public string FichiersAChargerText
        {
            get
            {
                var sb = new StringBuilder();

                foreach (var fic in FichiersACharger)
                {
                    sb.AppendFormat(CultureInfo.InvariantCulture, "{0};", fic);
                }

                sb.Append('¤'); // séparateur pour éviter la suppression des ; de fin
                return sb.ToString().Replace(";¤", "");
            }
        }

        /// <summary>Nom des fichiers à supprimer pour faire une mise à jour</summary>
        public StringCollection FichiersASupprimer { get; private set; }

        /// <summary> Nom des fichiers à supprimer en une seule ligne séparés par un ; </summary>
        public string FichiersASupprimerText
        {
            get
            {
                var sb = new StringBuilder();

                foreach (var fic in FichiersASupprimer)
                {
                    sb.AppendFormat(CultureInfo.InvariantCulture, "{0};", fic);
                }

                sb.Append('¤'); // séparateur pour éviter la suppression des ; de fin
                return sb.ToString().Replace(";¤", "");
            }
        }

        /// <summary>Détermine s'il faut réaliser une mise à jour</summary>
        /// <returns><c>true</c>, s'il faut effectuer une mise à jour.</returns>
        public bool MajNeeded
        {
            get { return FichiersACharger.Count > 0 | FichiersASupprimer.Count > 0; }
        }
    }
}
