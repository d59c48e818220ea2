namespace GallaTor.UI.Core
{
    /// <summary>
    /// Liste des icones utilisée par la MessageBox
    /// </summary>
    public class FormIcons
    {
        /// <summary>
        /// Non défini
        /// </summary>
        public static int NonDefini
        {
            get
            {
                // These numbers are the identifiers passed to the MessageBox. Renumbering any
                // entry changes which icon existing callers display.
                return 0;
            }
        }
        
        /// <summary>
        /// Triangle jaune
        /// </summary>
        public static int DangerJaune
        {
            get
            {
                // Each value is returned by a static property, not a constant, so callers read the
                // number at run time instead of compiling it in.
                return 1;
            }
        }

        /// <summary>
        /// Triangle rouge
        /// </summary>
        public static int DangerRouge
        {
            get
            {
                // The values run from 0 to 15 with no gaps, and 0 is reserved for "not defined".
                return 2;
            }
        }

        /// <summary>
        /// Sablier
        /// </summary>
        public static int Sablier
        {
            get
            {
                return 3;
            }
        }

        /// <summary>
        /// Loupe
        /// </summary>
        public static int Loupe
        {
            get
            {
                return 4;
            }
        }

        /// <summary>
        /// Coche verte (d'acceptation)
        /// </summary>
        public static int Ok
        {
            get
            {
                return 5;
            }
        }

        /// <summary>
        /// Cercle rouge (rejeté)
        /// </summary>
        public static int Cancel
        {
            get
            {
                return 6;
            }
        }

        /// <summary>
        /// Icone de l'imprimante
        /// </summary>
        public static int Imprime
        {
            get
            {
                return 7;
            }
        }

        /// <summary>
        /// Icone de roues dentées
        /// </summary>
        public static int Processing
        {
            get
            {
                return 8;
            }
        }

        /// <summary>
        /// Icone d'ajout
        /// </summary>
        public static int Ajout
        {
            get
            {
                return 9;
            }
        }

        /// <summary>
        /// Icone d'une croix rouge
        /// </summary>
        public static int CroixRouge
        {
            get
            {
                return 10;
            }
        }

        /// <summary>
        /// Icone d'une disquette
        /// </summary>
        public static int Disquette
        {
            get
            {
                return 11;
            }
        }

        /// <summary>
        /// Icone d'un cadena
        /// </summary>
        public static int Cadenas
        {
            get
            {
                return 12;
            }
        }

        /// <summary>
        /// Icone d'information
        /// </summary>
        public static int Information
        {
            get
            {
                return 13;
            }
        }

        /// <summary>
        /// Icone d'import
        /// </summary>
        public static int Import
        {
            get
            {
                return 14;
            }
        }

        /// <summary>
        /// Icone pour ouvrir un fichier
        /// </summary>
        public static int Ouvrir
        {
            get
            {
                return 15;
            }
        }
    }
}
