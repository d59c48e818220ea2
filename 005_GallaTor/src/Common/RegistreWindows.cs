using System;
using System.Data;
using Microsoft.Win32;
using System.IO;
using System.Security;

namespace GallaTor.Common
{
    /// <summary>
    /// Classe pour la gestion des valeurs dans la base de registre Windwos
    /// Chemin base de registre :
    /// HKEY_CURRENT_USER\Software\GallaTor\[NomApplication]\ [Section]\ [EntrĂ©es]
    /// </summary>
    public class RegistreWindows
    {
        /// <summary>
        /// Shared root, relative to HKEY_CURRENT_USER, for both per-application and COMMON
        /// settings.
        /// </summary>
        private const string CBLIB_REG_ROOT = @"Software\GallaTor\";
        /// <summary>
        /// Holds "company\application", and is placed under the root as one two-level path.
        /// </summary>
        private readonly string _appRegName;

        /// <summary>
        /// Constructeur de l'objet
        /// </summary>
        /// <param name="sAppSocieteName">Nom de l'entreprise de l'application</param>
        /// <param name="sAppRegName">Nom de l'application dans le registre</param>
        public RegistreWindows(string sAppSocieteName, string sAppRegName) => _appRegName = sAppSocieteName + "\\" + sAppRegName;

        /// <summary>
        /// MĂ©thode pĂ©rmettant dâenregistrer une clĂ© dans la section Options de base de registre pour l'application courante
        /// </summary>
        /// <param name="sCodeOption">Nom de la clĂ© Ă  enregistrer</param>
        /// <param name="sValeurOption">Valeur de la clĂ© Ă  enregistrer</param>
        /// <param name="eTypeValeur">Type de valeur dans la base de registre</param>
        /// <returns>Booleen, vrai si la clĂ© a bien Ă©tĂ© enregistrĂ©e</returns>
        public bool PutOption(string sCodeOption, string sValeurOption, RegistryValueKind eTypeValeur)
        {
            // Writes to the per-application "Options" section, not the shared COMMON key.
            return PutOption(sCodeOption, sValeurOption, eTypeValeur, "Options", false);
        }

        /// <summary>
        /// MĂ©thode pĂ©rmettant dâenregistrer une clĂ© dans la base de registre pour l'application courante
        /// </summary>
        /// <param name="sCodeOption">Nom de la clĂ© Ă  enregistrer</param>
        /// <param name="sValeurOption">Valeur de la clĂ© Ă  enregistrer</param>
        /// <param name="eTypeValeur">Type de valeur dans la base de registre</param>
        /// <param name="sSection">Section de la base de registre ou enregistrer la clĂ©</param>
        /// <param name="bUseGeneralKey">clĂ© gĂ©nĂŠrale Oui/Non</param>
        /// <returns>Booleen, vrai si la clĂ© a bien Ă©tĂ© enregistrĂ©e</returns>
        public bool PutOption(string sCodeOption, string sValeurOption, RegistryValueKind eTypeValeur, string sSection, bool bUseGeneralKey)
        {
            string argSSection;

            // Registry.SetValue needs the full path with the hive name. With sAppSocieteName "X",
            // sAppRegName "Y" and section "Options", the path is
            // HKEY_CURRENT_USER\Software\GallaTor\X\Y\Options. With bUseGeneralKey, every
            // application shares HKEY_CURRENT_USER\Software\GallaTor\COMMON\Options.
            argSSection = bUseGeneralKey ? @"HKEY_CURRENT_USER\Software\GallaTor\COMMON\" + sSection : @"HKEY_CURRENT_USER\Software\GallaTor\" + _appRegName + "\\" + sSection;
            try
            {
                // SetValue creates any missing keys along the path. sValeurOption is converted to
                // eTypeValeur, and a string that cannot convert (such as "abc" as DWord) throws
                // ArgumentException, which returns false.
                Registry.SetValue(argSSection, sCodeOption, sValeurOption, eTypeValeur);
                return true;
            }
            catch (System.Security.SecurityException)
            {
                return false;
            }
            catch (ArgumentNullException)
            {
                return false;
            }
            catch (UnauthorizedAccessException)
            {
                // ArgumentNullException must stay ahead of ArgumentException because it derives
                // from it. C# rejects a catch that comes after a catch for its base type.
                return false;
            }
            catch (ArgumentException)
            {
                return false;
            }
        }

        /// <summary>
        /// MĂ©thode retournant la valeur dâune clĂ©
        /// </summary>
        /// <param name="sCodeOption">Code option Ă  rechercher</param>
        /// <param name="eTypeParDefaut">Type par dĂŠfaut</param>
        /// <returns>String de la valeur de l'option</returns>
        public object GetOption(string sCodeOption, RegGetDefaultType eTypeParDefaut)
        {
            // Reads from the per-application "Options" section, not the shared COMMON key.
            return GetOption(sCodeOption, eTypeParDefaut, "Options", false);
        }

        /// <summary>
        /// MĂ©thode retournant la valeur dâune clĂ©
        /// </summary>
        /// <param name="sCodeOption">Code option Ă  rechercher</param>
        /// <param name="eTypeParDefaut">Type par dĂŠfaut</param>
        /// <param name="sSection">Section dans laquelle se trouve l'option</param>
        /// <param name="bUseGeneralKey">clĂ© gĂ©nĂŠrale Oui/Non</param>
        /// <returns>String de la valeur de l'option</returns>
        public object GetOption(string sCodeOption, RegGetDefaultType eTypeParDefaut, string sSection, bool bUseGeneralKey)
        {
            string sChemin = bUseGeneralKey ? @"HKEY_CURRENT_USER\Software\GallaTor\COMMON\" + sSection : @"HKEY_CURRENT_USER\Software\GallaTor\" + _appRegName + "\\" + sSection;
            string sValeurParDefaut;

            // The default is returned only when the section key exists but the value does not. A
            // missing section key gives null instead.
            switch (eTypeParDefaut)
            {
                // parDefaut "01/01/1900 00:00"
                case RegGetDefaultType.DateSZ:
                    {
                        sValeurParDefaut = "01/01/1900 00:00";
                        break;
                    }

                case RegGetDefaultType.NumSZ:
                case RegGetDefaultType.Num:
                    {
                        sValeurParDefaut = "0";
                        break;
                    }

                case RegGetDefaultType.SZ:
                    {
                        sValeurParDefaut = "";
                        break;
                    }

                case RegGetDefaultType.Unknown:
                    {
                        sValeurParDefaut = "";
                        break;
                    }

                // Any default type without its own case gets an empty string.
                default:
                    {
                        sValeurParDefaut = "";
                        break;
                    }
            }

            try
            {
                // The result keeps the stored kind: a DWord comes back as int, but the default is
                // always a string, such as "0" for Num.
                return Registry.GetValue(sChemin, sCodeOption, sValeurParDefaut);
            }
            catch (IOException)
            {
                return null;
            }
            catch (ArgumentException)
            {
                return null;
            }
            catch (System.Security.SecurityException)
            {
                return null;
            }
        }

        /// <summary>
        /// MĂŠthode permettant de vĂŠrifier l'existance d'une clĂŠ et de lâajouter si elle ne lâest pas.
        /// </summary>
        /// <param name="sCodeOption">Nom de la clĂ© Ă  enregistrer</param>
        /// <param name="sValeurIfMissing">Valeur de la clĂ© si elle n'existe pas</param>
        /// <param name="eTypeValeurIfMissing">type de variable de l'option si elle n'existe pas</param>
        /// <returns>vrai si la clĂ© a bien Ă©tĂ© ajoutĂŠ</returns>
        public RegCheckReponse CheckOption(string sCodeOption, string sValeurIfMissing, RegistryValueKind eTypeValeurIfMissing)
        {
            // Checks the per-application "Options" section, not the shared COMMON key.
            return CheckOption(sCodeOption, sValeurIfMissing, eTypeValeurIfMissing, "Options", false);
        }

        /// <summary>
        /// MĂŠthode permettant dâajouter une nouvelle clĂŠ si elle n'existe pas dans la section visĂŠ.
        /// </summary>
        /// <param name="sCodeOption">Nom de la clĂ© Ă  enregistrer</param>
        /// <param name="sValeurIfMissing">Valeur de la clĂ© si elle n'existe pas</param>
        /// <param name="eTypeValeurIfMissing">type de variable de l'option si elle n'existe pas</param>
        /// <param name="sSection">Section dans laquelle enregistrer la clĂ©</param>
        /// <param name="bUseGeneralKey">clĂ© gĂ©nĂŠrale Oui/Non</param>
        /// <returns>vrai si la clĂ© a bien Ă©tĂ© ajoutĂŠ</returns>
        public RegCheckReponse CheckOption(string sCodeOption, string sValeurIfMissing, RegistryValueKind eTypeValeurIfMissing, string sSection, bool bUseGeneralKey)
        {
            string argSSection;
            object valeurClee;
            RegCheckReponse eRetour;
            argSSection = bUseGeneralKey ? @"HKEY_CURRENT_USER\Software\GallaTor\COMMON\" + sSection : @"HKEY_CURRENT_USER\Software\GallaTor\" + _appRegName + "\\" + sSection;
            // section principale

            try
            {
                // Registry.GetValue returns null when the section key does not exist. A read error
                // is treated the same way, so the value is then written.
                valeurClee = Registry.GetValue(argSSection, sCodeOption, null);
            }
            catch (IOException)
            {
                valeurClee = null;
            }
            catch (ArgumentException)
            {
                valeurClee = null;
            }
            catch (System.Security.SecurityException)
            {
                valeurClee = null;
            }

            // Added means the write succeeded. Erreur means the write threw, and nothing is known
            // to be stored.
            if (valeurClee is null)
            {
                // Clef non trouvee => il faut lâajouter
                try
                {
                    Registry.SetValue(argSSection, sCodeOption, sValeurIfMissing, eTypeValeurIfMissing);
                    // Une nouvelle option vient dâĂŞtre ajoutĂŠe, c'est confirmĂŠ.
                    eRetour = RegCheckReponse.Added;
                }
                catch (System.Security.SecurityException)
                {
                    eRetour = RegCheckReponse.Erreur;
                }
                catch (ArgumentNullException)
                {
                    eRetour = RegCheckReponse.Erreur;
                }
                catch (UnauthorizedAccessException)
                {
                    // ArgumentNullException is caught before ArgumentException because it derives
                    // from it.
                    eRetour = RegCheckReponse.Erreur;
                }
                catch (ArgumentException)
                {
                    eRetour = RegCheckReponse.Erreur;
                }

            }
            else
            {
                // Clef trouvĂŠe
                eRetour = RegCheckReponse.Ok;
            }

            return eRetour;

        }

        /// <summary>
        /// MĂŠthode permettant de supprimer une section
        /// </summary>
        /// <param name="sSection">Nom de la section</param>
        /// <returns>vrai si la section a bien Ă©tĂŠ supprimĂŠe</returns>
        public bool DeleteSection(string sSection)
        {
            // Deletes under the per-application key, not the shared COMMON key.
            return DeleteSection(sSection, false);
        }

        /// <summary>
        /// MĂŠthode permettant de supprimer une section
        /// </summary>
        /// <param name="sSection">Nom de la section</param>
        /// <param name="bUseGeneralKey">clĂŠ gĂŠnĂŠrale Oui/Non</param>
        /// <returns>vrai si la section a bien Ă©tĂŠ supprimĂŠe</returns>
        public bool DeleteSection(string sSection, bool bUseGeneralKey)
        {
            RegistryKey objParentKey = null;

            // This path is relative to Registry.CurrentUser, without the hive prefix the other
            // methods use. It resolves to the same HKEY_CURRENT_USER\Software\GallaTor root.
            string sSectionParent = bUseGeneralKey ? @"Software\GallaTor\COMMON" : CBLIB_REG_ROOT + _appRegName;

            try
            {
                // The parent is opened writable because DeleteSubKeyTree needs write access on it.
                objParentKey = Registry.CurrentUser.OpenSubKey(sSectionParent, true);
                if (objParentKey is null)
                {
                    return false;
                }
                // Removes the section and all of its subkeys and values. A section that does not
                // exist throws ArgumentException, which returns false.
                objParentKey.DeleteSubKeyTree(sSection);
            }
            catch (SecurityException)
            {
                return false;
            }
            catch (ArgumentNullException)
            {
                // ArgumentNullException is caught before ArgumentException because it derives from
                // it.
                return false;
            }
            catch (ObjectDisposedException)
            {
                return false;
            }
            catch (ArgumentException)
            {
                return false;
            }
            finally
            {
                // Runs on both success and failure, so the parent handle is released even when the
                // delete throws.
                objParentKey?.Close();
            }

            return true;
        }

        /// <summary>
        /// MĂ©thode permettant de vĂŠrifier l'existence d'une section (subkey) spĂŠcifique dans une clĂŠ (registry key) de registre donnĂŠe.
        /// </summary>
        /// <param name="regHive">La ruche de registre Ă  interroger.</param>
        /// <param name="regKeyName">Le nom de la clĂŠ de base de registre Ă  interroger.</param>
        /// <param name="subKeyName">Le nom de la section Ă  vĂŠrifier.</param>
        /// <returns>Retourne vrai si la section spĂŠcifiĂŠe existe dans la clĂŠ spĂŠcifiĂŠe, sinon retourne faux.</returns>
        public static bool CheckExistsSubKey(RegistryHive regHive, string regKeyName, string subKeyName)
        {
            // An empty machine name opens the hive on the local computer.
            using (RegistryKey key = RegistryKey.OpenRemoteBaseKey(regHive, ""))
            {
                if (key is null)
                {
                    // La clĂŠ du registre n'existe pas
                    return false;
                }

                // Opened read-only; regKeyName is a path relative to the hive root.
                using (RegistryKey subKey = key.OpenSubKey(regKeyName))
                {
                    if (subKey is null)
                    {
                        // La clĂŠ du registre n'existe pas
                        return false;
                    }

                    // Only direct children are listed, so a nested name deeper down does not
                    // match.
                    string[] subKeysList = subKey.GetSubKeyNames();

                    foreach (string keyName in subKeysList)
                    {
                        // Null on either side counts as "". The match is exact and case-sensitive.
                        if ((keyName ?? "") == (subKeyName ?? ""))
                        {
                            return true;
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// MĂŠthode permettant de rĂŠcupĂŠrer la valeur d'une clĂŠ (value) spĂŠcifique dans une section (subkey) de registre donnĂŠe.
        /// </summary>
        /// <param name="regHive">La ruche de registre Ă  interroger.</param>
        /// <param name="regKeyName">Le nom de la section de base de registre Ă  interroger.</param>
        /// <param name="valueName">Le nom de la clĂŠ Ă  vĂŠrifier.</param>
        /// <returns>Retourne la valeur de la clĂŠ spĂŠcifĂŠe dans la section spĂŠcifiĂŠe. Si la clĂŠ n'existe pas, retourne null.</returns>
        public static object RegistryGetValue(RegistryHive regHive, string regKeyName, string valueName)
        {
            using (RegistryKey key = RegistryKey.OpenRemoteBaseKey(regHive, ""))
            {
                if (key is null)
                {
                    // La clĂŠ du registre n'existe pas
                    return null;
                }

                using (RegistryKey subKey = key.OpenSubKey(regKeyName))
                {
                    if (subKey is null)
                    {
                        // La clĂŠ du registre n'existe pas
                        return null;
                    }

                    // Returns null when the value is absent. Expandable strings come back with
                    // their environment variables expanded.
                    return subKey.GetValue(valueName);
                }
            }
        }

        /// <summary>
        /// MĂŠthode permettant de vĂŠrifier l'existence d'une clĂŠ (value) spĂŠcifique dans une section (subkey) de registre donnĂŠe.
        /// </summary>
        /// <param name="regHive">La ruche de registre Ă  interroger.</param>
        /// <param name="regKeyName">Le nom de la section de base de registre Ă  interroger.</param>
        /// <param name="valueName">Le nom de la clĂŠ Ă  vĂŠrifier.</param>
        /// <returns>Retourne vrai si la clĂŠ spĂŠcifiĂŠe existe dans la section spĂŠcifiĂŠe, sinon retourne faux.</returns>
        public static bool RegistryValueExists(RegistryHive regHive, string regKeyName, string valueName)
        {
            // Relies on RegistryGetValue returning null for a missing hive, key or value.
            object value = RegistryGetValue(regHive, regKeyName, valueName);

            // La valeur existe dans le registre ; on renvoie true
            return value != null;
        }

        /// <summary>
        /// MĂŠthode permettant de vĂŠrifier si une clĂŠ (value) spĂŠcifique dans une section (subkey) de registre donnĂŠe existe et contient la valeur attendue.
        /// </summary>
        /// <param name="regHive">La ruche de registre Ă  interroger.</param>
        /// <param name="regKeyName">Le nom de la section de base de registre Ă  interroger.</param>
        /// <param name="valueName">Le nom de la clĂŠ Ă  vĂŠrifier.</param>
        /// <param name="expectedValue">La valeur attendue pour la clĂŠ.</param>
        /// <returns>Retourne vrai si la clĂŠ spĂŠcifiĂŠe existe dans la section spĂŠcifiĂŠe et contient la valeur attendue, sinon retourne faux.</returns>
        public static bool RegistryCheckValue(RegistryHive regHive, string regKeyName, string valueName, object expectedValue)
        {
            object value = RegistryGetValue(regHive, regKeyName, valueName);

            // A null expected value always gives false, even when the registry value is also
            // absent.
            if (expectedValue == null)
            {
                // La valeur attendue est invalide ; on renvoie false
                return false;
            }

            // Compares text forms, so a stored DWord 1 matches an expected "1" or 1.
            if (value != null)
            {
                // VĂŠrifie si la valeur du registre ĂŠgale la valeur attendue
                return (value.ToString() ?? "") == (expectedValue.ToString() ?? "");
            }

            // La clĂŠ n'existe pas dans le registre ; on renvoie false
            return false;
        }
    }
}
