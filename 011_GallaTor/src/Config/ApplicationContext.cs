using System.Collections.Generic;
using Microsoft.Extensions.Configuration;

namespace GallaTor.Config
{
    /// <summary>Classe statique permettant de stocker des valeurs pour l'application et de les récupérer partout.</summary>
    [System.Obsolete("Cette classe est obsolète et va être supprimée. Il faut utiliser les 'settings' de l'application issus de l'injection de dépendance.")]
    public static class ApplicationContext
    {
        /// <summary>
        /// Dictionaire gérant le context
        /// </summary>
        private static readonly Dictionary<string, object> s_Dic = new Dictionary<string, object>();

        /// <summary>
        /// Clé de stockage de la configuartion
        /// </summary>
        private const string NETCORECONFIG = "NETCORECONFIG";

        /// <summary>
        /// Clé de stockage du flag d'historisation
        /// </summary>
        private const string HISTOENABLED = "HISTO_ENABLED";

        /// <summary>
        /// Clé de stockage du mode test (pour les tests unitaires)
        /// </summary>
        private const string MODETEST = "MODE_TEST";

        /// <summary>
        /// Clé de stockage de l'impression
        /// </summary>
        private const string PRINTENABLED = "PRINT_ENABLED";

        /// <summary>
        /// Variable de configuration charger
        /// </summary>
        [System.Obsolete("Ajouté temporairement par souci de compatibilité de la V5 avec les bouts de code passés en V6. A retirer dès que possible.")]
        public static IConfiguration? NetCoreConfiguration
        {
            // Throws InvalidCastException if something other than an IConfiguration was stored
            // under this key through SetContextValue.
            get { return (IConfiguration?)GetContextValue(NETCORECONFIG); }
            set
            {
                // A null value is ignored, so once set, the configuration cannot be cleared
                // through this property.
                if (value == null)
                { return; }

                SetContextValue(NETCORECONFIG, value);
            }
        }

        /// <summary>
        /// Flag d'historisation
        /// </summary>
        public static bool HistorisationEnabled
        {
            get
            {
                // Outside test mode the flag is always true, whatever value is stored.
                if (ModeTest)
                {
                    // Reading in test mode writes a default of false, so this getter changes the
                    // shared dictionary.
                    if (!ContextExists(HISTOENABLED))
                    {
                        SetContextValue(HISTOENABLED, false);
                    }
                    object o = GetContextValue(HISTOENABLED);
                    // The cast throws if a non-bool was stored under this key through
                    // SetContextValue.
                    return (o != null && (bool)o);
                }
                else
                    return true;
            }
            set
            {
                // Outside test mode any assignment stores true, so setting false has no effect.
                if (ModeTest)
                {
                    SetContextValue(HISTOENABLED, value);
                }
                else
                    SetContextValue(HISTOENABLED, true);
            }
        }

        /// <summary>
        /// Mode test
        /// </summary>
        public static bool ModeTest
        {
            get
            {
                // The first read stores false, so ContextExists(MODETEST) is true after any read.
                if (!ContextExists(MODETEST))
                {
                    SetContextValue(MODETEST, false);
                }
                object o = GetContextValue(MODETEST);
                return (o != null && (bool)o);
            }
            set
            {
                SetContextValue(MODETEST, value);
            }
        }

        /// <summary>
        /// Flag d'edition
        /// </summary>
        public static bool PrintingEnabled
        {
            get
            {
                // ModeTest is checked first, so turning test mode off makes this return true even
                // if false was stored.
                if (ModeTest)
                {
                    if (!ContextExists(PRINTENABLED))
                    {
                        SetContextValue(PRINTENABLED, false);
                    }
                    object o = GetContextValue(PRINTENABLED);
                    return (o != null && (bool)o);
                }
                else
                return true;
            }
            set
            {
                // Outside test mode any assignment stores true, so setting false has no effect.
                if (ModeTest)
                {
                    SetContextValue(PRINTENABLED, value);
                }
                else
                    SetContextValue(PRINTENABLED, true);
            }
        }

        /// <summary>
        /// Indique si un valeur existe dans le context
        /// </summary>
        /// <param name="key">Clé</param>
        public static bool ContextExists(string key)
        {
            return (s_Dic.ContainsKey(key));
        }

        /// <summary>
        /// Renvoi la valeur stocké pour une clé donnée. Renvoi null si la clé n'existe pas
        /// </summary>
        /// <param name="key">Clé à recherchée</param>
        public static object? GetContextValue(string key)
        {
            // Returns null both for a missing key and for a stored null; use ContextExists to tell
            // them apart.
            if (!s_Dic.TryGetValue(key, out var value))
            {
                return null;
            }
            return value;
        }

        /// <summary>
        /// Ajoute la valeur d'une clé de context
        /// </summary>
        /// <param name="key">Clé de context</param>
        /// <param name="value">Valeur du context</param>
        public static void SetContextValue(string key, object? value)
        {
            // Adds or overwrites, with no locking on the one static dictionary shared by all
            // callers.
            if (s_Dic.ContainsKey(key))
            {
                s_Dic[key] = value!;
            }
            else
            {
                s_Dic.Add(key, value!);
            }
        }
    }
}
