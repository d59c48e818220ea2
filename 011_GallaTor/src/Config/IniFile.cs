using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using GallaTor.Extensions;

namespace GallaTor.Config
{
    /// <summary>
    /// Represents an INI file, facilitating the reading and writing of values in such format.
    /// </summary>
    /// <remarks>This class allows for optional localization of the file - it can either be located in an exact par, or a combination of individual files can be merged.</remarks>
    public sealed class IniFile
    {
        /// <summary>
        /// Nom attribué au fichier INI lu.
        /// </summary>
        private readonly string _iniFileName;

        /// <summary>
        /// Informations lues à partir du fichier INI.
        /// </summary>
        /// <remarks>Le premier "niveau""de données est appelé "Section", contient les informations "Key". </remarks>
        private IniParser.Model.IniData _data;

        /// <summary>
        /// This character is used by the IniDataParser for store key names of sections.
        /// We need to store keys in a big dictionary so we are going to create a special
        /// key name with a join of section + this char + key name.
        /// </summary>
        private const char COMBINED_KEY_SEPARATOR = '¤';

        /// <summary>
        /// Chaîne de caractères à envoyer en tant que valeur par défaut par la fonction interne si aucun paramètre par défaut n'est fourni.
        /// </summary>
        /// <remarks>
        /// Cette chaîne n'étant pas supposée se retrouver dans un fichier INI (cette chaîne est interdite dans ce type de fichier), elle permet de détecter l'absecnce d'informations.
        /// </remarks>
        private const string INNER_FALLBACK_STRING = "**N/A**";

        /// <summary>
        /// Constructeur sans valeur de remplacement, pour l'utilisation d'un fichier INI déjà existant.
        /// </summary>
        public IniFile(string iniFileName) : this(iniFileName, false)
        {
        }

        /// <summary>
        /// Constructeur representant un fichier INI.
        /// </summary>
        /// <param name="iniFileName">
        /// Fichier INI à utiliser.
        /// </param>
        /// <param name="isNewFile">
        /// Indique qu'il s'agit d'un nouveau fichier INI.
        /// </param>
        public IniFile(string iniFileName, bool isNewFile)
        {
            // The path is kept as given. Every load and save goes back to this same file.
            _iniFileName = iniFileName;
            // A new file starts from empty in-memory data, which LoadData(false) keeps. A null
            // value means the file is read on first access.
            _data = isNewFile ? new IniParser.Model.IniData() : null;
        }
        #region Private methods

        /// <summary>
        /// Private method which loads the content of the INI file in memory.
        /// </summary>
        /// <param name="forceReload">
        /// Indique si oui ou non le fichier doit être relu même s'il a déjà été chargé en mémoire.
        /// </param>
        private void LoadData(bool forceReload)
        {
            // cache data in memory
            if (_data != null && !forceReload) return;

            // When the file does not exist, the data starts empty: reads give their defaults and
            // the first write creates the file.
            if (File.Exists(_iniFileName))
            {
                var parser = new IniParser.FileIniDataParser();
                _data = parser.ReadFile(_iniFileName);
            }
            else
                _data = new IniParser.Model.IniData();
        }

        /// <summary>
        /// Write in setting file with current Global dictionary values.
        /// </summary>
        private void SaveData()
        {
            var parser = new IniParser.FileIniDataParser();
            // The whole in-memory data replaces the file content. Every changing method ends here,
            // so each change is written to disk at once.
            parser.WriteFile(_iniFileName, _data, null);
        }

        /// <summary>
        /// Lecture d'une chaîne de caractères en utilisant toutes les possibilités.
        /// </summary>
        private string ReadString(string sectionName, string key, string defaultValue, List<string> comments, bool createOnFail)
        {
            // Reload .ini file
            LoadData(false);

            // Memory data flags setting
            var isValAbsent = false;

            // Read string
            string sData;
            // An empty or null section name addresses the global keys, those placed before the
            // first section header.
            if (string.IsNullOrEmpty(sectionName))
            {
                if (_data.Global.ContainsKey(key))
                    sData = _data.Global[key];
                else
                {
                    sData = defaultValue;
                    isValAbsent = true;
                }
            }
            else
            {
                // Set Key separator
                _data.SectionKeySeparator = COMBINED_KEY_SEPARATOR;

                // Set with a enhanced format to improve comparisons
                var completeKey = "{0}{1}{2}".ToFormatInvariant(sectionName, COMBINED_KEY_SEPARATOR, key);
                // The lookup key joins section and key, e.g. section "Main" and key "Port" give
                // "Main¤Port".
                if (!_data.TryGetKey(completeKey, out sData))
                {
                    sData = defaultValue;
                    isValAbsent = true;
                }
            }

            // Write if requested
            if (isValAbsent && createOnFail)
                SetString(sectionName, key, sData, comments);

            // With createOnFail the default and its comments are written before returning. The
            // returned value is the default either way.
            return sData;
        }

        /// <summary>
        /// Lecture d'un paramètre de type booléen indicant si la clause d'une variable avec une valeur par défaut est présente.
        /// </summary>
        private bool ReadBoolean(string sectionName, string key, bool defaultValue, List<string> comments, bool createOnFail)
        {
            // The text is read with the marker as fallback, which separates a missing key from one
            // whose text does not parse. Only a missing key is ever written back; unparsable text
            // just returns the default.
            var isKeyAbsent = false;

            // Read data
            var sData = ReadString(sectionName, key, INNER_FALLBACK_STRING, null, false);

            // Convert data
            bool iVal;
            // Null is compared as an empty string, so only the marker itself counts as "absent".
            if ((sData ?? "") == INNER_FALLBACK_STRING)
            {
                // Get default value
                iVal = defaultValue;
                isKeyAbsent = true;
            }
            else if (!bool.TryParse(sData, out iVal))
            {
                // Manage booleans written as integers
                if (sData == "0")
                    iVal = false;
                else if (sData == "1" || sData == "-1")
                    iVal = true;
                else
                    iVal = defaultValue;
            }

            // Write if requested
            if (isKeyAbsent && createOnFail)
                SetBoolean(sectionName, key, iVal, comments);

            // "True" or "false" in any case goes through bool.TryParse. "0" gives false, and "1"
            // or "-1" give true. Any other text, e.g. "yes", gives the default.
            return iVal;
        }

        /// <summary>
        /// Lecture d'un paramètre de type entier indiquant si la clause d'une variable avec une valeur par défaut est présente.
        /// </summary>
        private int ReadInteger(string sectionName, string key, int defaultValue, List<string> comments, bool createOnFail)
        {
            // NumberStyles.Any accepts signs, spaces, thousands separators and currency symbols
            // under the invariant culture, so "1,234" reads as 1234. Unparsable text returns the
            // default and is not rewritten.
            var isKeyAbsent = false;

            // Read data
            var sData = ReadString(sectionName, key, INNER_FALLBACK_STRING, null, false);

            // Convert data
            int iVal;
            if ((sData ?? "") == INNER_FALLBACK_STRING)
            {
                // Get default value
                iVal = defaultValue;
                isKeyAbsent = true;
            }
            else if (!int.TryParse(sData, NumberStyles.Any, CultureInfo.InvariantCulture, out iVal))
                iVal = defaultValue;

            // Write if requested
            if (isKeyAbsent && createOnFail)
                SetInteger(sectionName, key, iVal, comments);

            return iVal;
        }

        /// <summary>
        /// Lecture d'un paramètre de type numérique indiquant si la clause d'une variable avec une valeur par défaut est présente.
        /// </summary>
        private double ReadDouble(string sectionName, string key, double defaultValue, List<string> comments, bool createOnFail)
        {
            // Under NumberStyles.Any with the invariant culture the comma is a thousands
            // separator, so "1,5" reads as 15 and "1.5" as 1.5.
            var isKeyAbsent = false;

            // Read data
            var sData = ReadString(sectionName, key, INNER_FALLBACK_STRING, null, false);

            // Convert data
            double fVal;
            if ((sData ?? "") == INNER_FALLBACK_STRING)
            {
                // Get default value
                fVal = defaultValue;
                isKeyAbsent = true;
            }
            else if (!double.TryParse(sData, NumberStyles.Any, CultureInfo.InvariantCulture, out fVal))
                fVal = defaultValue;

            // Write if requested
            if (isKeyAbsent && createOnFail)
                SetDouble(sectionName, key, fVal, comments);

            return fVal;
        }

        /// <summary>
        /// Lecture d'un paramètre de type date indiquant si la clause d'une variable avec une valeur par défaut est présente.
        /// </summary>
        private DateTime ReadDate(string sectionName, string key, DateTime defaultValue, List<string> comments, bool createOnFail)
        {
            // The text is parsed with the invariant culture. Values written by SetDate use the
            // yyyy-MM-dd form, which reads back at midnight.
            var isKeyAbsent = false;

            // Read data
            var sData = ReadString(sectionName, key, INNER_FALLBACK_STRING, null, false);

            // Convert data
            DateTime dtVal;
            if ((sData ?? "") == INNER_FALLBACK_STRING)
            {
                // Get default value
                dtVal = defaultValue;
                isKeyAbsent = true;
            }
            else if (!DateTime.TryParse(sData, CultureInfo.InvariantCulture, DateTimeStyles.None, out dtVal))
                dtVal = defaultValue;

            // Write if requested
            if (isKeyAbsent && createOnFail)
                SetDate(sectionName, key, dtVal, comments);

            return dtVal;
        }

        /// <summary>
        /// Écrire une paire de code/valeur dans le fichier INI.
        /// </summary>
        private void WriteKey(string sectionName, string key, string value, List<string> comments)
        {
            // Loads the file only if it is not yet cached, so pending in-memory data is kept and
            // extended.
            LoadData(false);

            // New data entered
            var kData = new IniParser.Model.KeyData(key) { Value = value};

            // Add comments if any
            if (comments != null)
                kData.Comments = comments;

            if (string.IsNullOrEmpty(sectionName))
            {
                if (_data.Global.ContainsKey(key))
                    // Override already existing value
                    _data.Global.SetKeyData(kData);
                else
                    // Add value because it doesn't exist yet
                    _data.Global.AddKey(kData);
            }
            else
            {
                // This section object is used only when the section does not exist yet. Otherwise
                // the existing section receives the key.
                var section = new IniParser.Model.SectionData(sectionName);
                if (!_data.Sections.ContainsSection(sectionName))
                {
                    // Add value from scratch
                    _data.Sections.Add(section);
                }

                // An existing key is replaced by the new key data, which carries the given value
                // and comments.
                if (_data.Sections[sectionName].ContainsKey(key))
                    // Override already existing value
                    _data.Sections[sectionName].SetKeyData(kData);
                else
                    // Add value because it doesn't exist yet
                    _data.Sections[sectionName].AddKey(kData);
            }
            // The file is rewritten after every single key write.
            SaveData();
        }

        /// <summary>
        /// Efface une clef écrite dans le fichier INI.
        /// </summary>
        private void DeleteKey(string sectionName, string key)
        {
            // The file is saved even when the key was not found, leaving its content unchanged.
            LoadData(false);

            if (string.IsNullOrEmpty(sectionName))
            {
                if (_data.Global.ContainsKey(key))
                    _data.Global.RemoveKey(key);
            }
            else
            {
                if (_data.Sections.ContainsSection(sectionName) && _data.Sections[sectionName].ContainsKey(key))
                {
                    _data.Sections[sectionName].RemoveKey(key);
                }
            }

            SaveData();
        }

        /// <summary>
        /// Get comments for a key in a section.
        /// </summary>
        private List<string> ReadComments(string sectionName, string key)
        {
            LoadData(false);

            // Null means the section or key is absent, which differs from a key that exists with
            // an empty comment list.
            List<string> sComments = null;

            if (string.IsNullOrEmpty(sectionName))
            {
                if (_data.Global.ContainsKey(key))
                {
                    sComments = _data.Global.GetKeyData(key).Comments;
                }
            }
            else
            {
                if (_data.Sections.ContainsSection(sectionName) && _data.Sections[sectionName].ContainsKey(key))
                {
                    sComments = _data.Sections[sectionName].GetKeyData(key).Comments;
                }
            }

            return sComments;
        }

        /// <summary>
        /// Get comments for a section.
        /// </summary>
        private List<string> ReadComments(string sectionName)
        {
            // Cannot set comments for a non-section
            if (string.IsNullOrEmpty(sectionName)) throw new InvalidOperationException(CB_Config.Section_InvalidOperation);

            // Section comments need a named section. The global area has no header for them to
            // attach to.
            LoadData(false);

            List<string> sComments = null;

            // Determines whether the specified section exists in the underlying sections collection
            if (_data.Sections.ContainsSection(sectionName))
            {
                sComments = _data.Sections.GetSectionData(sectionName).Comments;
            }

            return sComments;
        }

        /// <summary>
        /// Write comments for a key in an existing section.
        /// </summary>
        private void WriteComments(string sectionName, string key, List<string> comments)
        {
            LoadData(false);

            if (string.IsNullOrEmpty(sectionName))
            {
                if (_data.Global.ContainsKey(key))
                {
                    var sComments = _data.Global.GetKeyData(key).Comments;
                    // Existing comments are cleared first, so passing null removes them all
                    // instead of keeping them.
                    sComments.Clear();
                    if (comments != null)
                        sComments.AddRange(comments);
                }
            }
            else
            {
                if (_data.Sections.ContainsSection(sectionName) && _data.Sections[sectionName].ContainsKey(key))
                {
                    var sComments = _data.Sections[sectionName].GetKeyData(key).Comments;
                    sComments.Clear();
                    if (comments != null)
                        sComments.AddRange(comments);
                }
            }

            // When the section or key is absent nothing changes, but the file is still written.
            SaveData();
        }

        /// <summary>
        /// Write comments for a section.
        /// </summary>
        private void WriteComments(string sectionName, List<string> comments)
        {
            // Cannot set comments for a non-section
            if (string.IsNullOrEmpty(sectionName)) throw new InvalidOperationException(CB_Config.Section_InvalidOperation);

            // Only an existing section gets comments. This method never creates one.
            LoadData(false);

            // Determines whether the specified section exists in the underlying sections collection
            if (_data.Sections.ContainsSection(sectionName))
            {
                var sComments = _data.Sections.GetSectionData(sectionName).Comments;
                sComments.Clear();
                if (comments != null)
                    sComments.AddRange(comments);
            }

            SaveData();
        }

        /// <summary>
        /// Delete comments from a key in an existing section.
        /// </summary>
        private void DeleteComments(string sectionName, string key)
        {
            LoadData(false);

            if (string.IsNullOrEmpty(sectionName))
            {
                if (_data.Global.ContainsKey(key))
                    _data.Global.GetKeyData(key).Comments.Clear();
            }
            else
            {
                if (_data.Sections.ContainsSection(sectionName) && _data.Sections[sectionName].ContainsKey(key))
                {
                    _data.Sections[sectionName].GetKeyData(key).Comments.Clear();
                }
            }

            SaveData();
        }

        /// <summary>
        /// Delete comments from an existing section.
        /// </summary>
        private void DeleteComments(string sectionName)
        {
            // Cannot set comments for a non-section
            if (string.IsNullOrEmpty(sectionName)) throw new InvalidOperationException(CB_Config.Section_InvalidOperation);

            LoadData(false);

            // Determines whether the specified section exists in the underlying sections collection
            if (_data.Sections.ContainsSection(sectionName))
            {
                var sections = _data.Sections.GetSectionData(sectionName);
                sections.Comments.Clear();
            }

            SaveData();
        }

        /// <summary>
        /// Delete specific section items from the opened settings file.
        /// </summary>
        private void DeleteSection(string sectionName)
        {
            LoadData(false);

            // An empty section name clears every global key and leaves all named sections in
            // place.
            if (string.IsNullOrEmpty(sectionName))
                _data.Global.RemoveAllKeys();
            else
            {
                if (_data.Sections.ContainsSection(sectionName))
                {
                    _data.Sections.RemoveSection(sectionName);
                }
            }

            SaveData();
        }

        /// <summary>
        /// Convert a single comment to data for the DLL.
        /// </summary>
        private static List<string> ProcessComment(string comment)
        {
            // Whitespace or empty text becomes null, meaning "no comments". The overloads that
            // pass string.Empty therefore write no comment.
            if (string.IsNullOrWhiteSpace(comment)) return null;

            var sCommentaires = new List<string> { comment };
            return sCommentaires;
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Return a string value from the specified section and key.
        /// </summary>
        public string GetString(string sectionName, string key, string defaultValue)
        {
            // Reads never create the key. A missing key returns the given default.
            return ReadString(sectionName, key, defaultValue, null, false);
        }

        /// <summary>
        /// Return a string value from the specified section and key.
        /// </summary>
        public string GetString(string sectionName, string key)
        {
            // A missing key returns an empty string, which cannot be told apart from a key stored
            // with an empty value.
            return ReadString(sectionName, key, string.Empty, null, false);
        }

        /// <summary>
        /// Return a boolean value from the specified section and key.
        /// </summary>
        public bool GetBoolean(string sectionName, string key, bool defaultValue)
        {
            return ReadBoolean(sectionName, key, defaultValue, null, false);
        }

        /// <summary>
        /// Return a boolean value from the specified section and key.
        /// </summary>
        public bool GetBoolean(string sectionName, string key)
        {
            return ReadBoolean(sectionName, key, default(bool), null, false);
        }

        /// <summary>
        /// Return a integer value from the specified section and key.
        /// </summary>
        /// <remarks>This function does not manage hex or octal numbers.</remarks>
        public int GetInteger(string sectionName, string key, int defaultValue)
        {
            return ReadInteger(sectionName, key, defaultValue, null, false);
        }

        /// <summary>
        /// Return a integer value from the specified section and key.
        /// </summary>
        /// <remarks>This function does not manage hex or octal numbers.</remarks>
        public int GetInteger(string sectionName, string key)
        {
            return ReadInteger(sectionName, key, default(int), null, false);
        }

        /// <summary>
        /// Return a double value from the specified section and key.
        /// </summary>
        public double GetDouble(string sectionName, string key, double defaultValue)
        {
            return ReadDouble(sectionName, key, defaultValue, null, false);
        }

        /// <summary>
        /// Return a double value from the specified section and key.
        /// </summary>
        public double GetDouble(string sectionName, string key)
        {
            return ReadDouble(sectionName, key, default(double), null, false);
        }

        /// <summary>
        /// Return a date value from the specified section and key.
        /// </summary>
        public DateTime GetDate(string sectionName, string key, DateTime defaultValue)
        {
            return ReadDate(sectionName, key, defaultValue, null, false);
        }

        /// <summary>
        /// Return a date value from the specified section and key.
        /// </summary>
        public DateTime GetDate(string sectionName, string key)
        {
            return ReadDate(sectionName, key, default(DateTime), null, false);
        }

        /// <summary>
        /// Write a string value in the specified section and key.
        /// </summary>
        public void SetString(string sectionName, string key, string value)
        {
            WriteKey(sectionName, key, value, null);
        }

        /// <summary>
        /// Write a string value in the specified section and key.
        /// </summary>
        public void SetString(string sectionName, string key, string value, string comment)
        {
            WriteKey(sectionName, key, value, ProcessComment(comment));
        }

        /// <summary>
        /// Write a string value in the specified section and key.
        /// </summary>
        public void SetString(string sectionName, string key, string value, List<string> comments)
        {
            WriteKey(sectionName, key, value, comments);
        }

        /// <summary>
        /// Write a boolean value in the specified section and key.
        /// </summary>
        public void SetBoolean(string sectionName, string key, bool value)
        {
            // An empty comment becomes null through ProcessComment, so the key is written without
            // comments.
            SetBoolean(sectionName, key, value, string.Empty);
        }

        /// <summary>
        /// Write a boolean value in the specified section and key.
        /// </summary>
        public void SetBoolean(string sectionName, string key, bool value, string comment)
        {
            SetBoolean(sectionName, key, value, ProcessComment(comment));
        }

        /// <summary>
        /// Write a boolean value in the specified section and key.
        /// </summary>
        public void SetBoolean(string sectionName, string key, bool value, List<string> comments)
        {
            // Booleans are stored as "1" or "0". ReadBoolean maps both back.
            var sVal = value ? "1" : "0";
            WriteKey(sectionName, key, sVal, comments);
        }

        /// <summary>
        /// Write a integer value in the specified section and key.
        /// </summary>
        public void SetInteger(string sectionName, string key, int value)
        {
            SetInteger(sectionName, key, value, string.Empty);
        }

        /// <summary>
        /// Write a integer value in the specified section and key.
        /// </summary>
        public void SetInteger(string sectionName, string key, int value, string comment)
        {
            SetInteger(sectionName, key, value, ProcessComment(comment));
        }

        /// <summary>
        /// Write a integer value in the specified section and key.
        /// </summary>
        public void SetInteger(string sectionName, string key, int value, List<string> comments)
        {
            // Invariant formatting keeps the text parsable by ReadInteger on any machine.
            var sVal = value.ToString(CultureInfo.InvariantCulture);
            WriteKey(sectionName, key, sVal, comments);
        }

        /// <summary>
        /// Write a double value in the specified section and key.
        /// </summary>
        public void SetDouble(string sectionName, string key, double value)
        {
            SetDouble(sectionName, key, value, string.Empty);
        }

        /// <summary>
        /// Write a double value in the specified section and key.
        /// </summary>
        public void SetDouble(string sectionName, string key, double value, string comment)
        {
            SetDouble(sectionName, key, value, ProcessComment(comment));
        }

        /// <summary>
        /// Write a double value in the specified section and key.
        /// </summary>
        public void SetDouble(string sectionName, string key, double value, List<string> comments)
        {
            // The invariant decimal point matches the culture that ReadDouble parses with.
            var sVal = value.ToString(CultureInfo.InvariantCulture);
            WriteKey(sectionName, key, sVal, comments);
        }

        /// <summary>
        /// Write a date value in the specified section and key.
        /// </summary>
        public void SetDate(string sectionName, string key, DateTime value)
        {
            SetDate(sectionName, key, value, string.Empty);
        }

        /// <summary>
        /// Write a date value in the specified section and key.
        /// </summary>
        public void SetDate(string sectionName, string key, DateTime value, string comment)
        {
            SetDate(sectionName, key, value, ProcessComment(comment));
        }

        /// <summary>
        /// Write a date value in the specified section and key.
        /// </summary>
        public void SetDate(string sectionName, string key, DateTime value, List<string> comments)
        {
            // Only the date part is stored, so any time of day is lost on the way back.
            var sVal = value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
            WriteKey(sectionName, key, sVal, comments);
        }

        /// <summary>
        /// Return a string value from the specified section and key, if not found it will write the value.
        /// </summary>
        public string GetOrCreateString(string sectionName, string key, string defaultValue)
        {
            // The GetOrCreate methods write the default only when the key is missing. A present
            // but unparsable value is returned as the default and left as it is in the file.
            return ReadString(sectionName, key, defaultValue, null, true);
        }

        /// <summary>
        /// Return a string value from the specified section and key, if not found it will write the value.
        /// </summary>
        public string GetOrCreateString(string sectionName, string key, string defaultValue, string comment)
        {
            return ReadString(sectionName, key, defaultValue, ProcessComment(comment), true);
        }

        /// <summary>
        /// Return a string value from the specified section and key, if not found it will write the value.
        /// </summary>
        public string GetOrCreateString(string sectionName, string key, string defaultValue, List<string> defaultComments)
        {
            return ReadString(sectionName, key, defaultValue, defaultComments, true);
        }

        /// <summary>
        /// Return a boolean value from the specified section and key, if not found it will write the value.
        /// </summary>
        public bool GetOrCreateBoolean(string sectionName, string key, bool defaultValue)
        {
            return ReadBoolean(sectionName, key, defaultValue, null, true);
        }

        /// <summary>
        /// Return a boolean value from the specified section and key, if not found it will write the value.
        /// </summary>
        public bool GetOrCreateBoolean(string sectionName, string key, bool defaultValue, string comment)
        {
            return ReadBoolean(sectionName, key, defaultValue, ProcessComment(comment), true);
        }

        /// <summary>
        /// Return a boolean value from the specified section and key, if not found it will write the value.
        /// </summary>
        public bool GetOrCreateBoolean(string sectionName, string key, bool defaultValue, List<string> defaultComments)
        {
            return ReadBoolean(sectionName, key, defaultValue, defaultComments, true);
        }

        /// <summary>
        /// Return a integer value from the specified section and key, if not found it will write the value.
        /// </summary>
        public int GetOrCreateInteger(string sectionName, string key, int defaultValue)
        {
            return ReadInteger(sectionName, key, defaultValue, null, true);
        }

        /// <summary>
        /// Return a integer value from the specified section and key, if not found it will write the value.
        /// </summary>
        public int GetOrCreateInteger(string sectionName, string key, int defaultValue, string comment)
        {
            return ReadInteger(sectionName, key, defaultValue, ProcessComment(comment), true);
        }

        /// <summary>
        /// Return a integer value from the specified section and key, if not found it will write the value.
        /// </summary>
        public int GetOrCreateInteger(string sectionName, string key, int defaultValue, List<string> defaultComments)
        {
            return ReadInteger(sectionName, key, defaultValue, defaultComments, true);
        }

        /// <summary>
        /// Return a double value from the specified section and key, if not found it will write the value.
        /// </summary>
        public double GetOrCreateDouble(string sectionName, string key, double defaultValue)
        {
            return ReadDouble(sectionName, key, defaultValue, null, true);
        }

        /// <summary>
        /// Return a double value from the specified section and key, if not found it will write the value.
        /// </summary>
        public double GetOrCreateDouble(string sectionName, string key, double defaultValue, string comment)
        {
            return ReadDouble(sectionName, key, defaultValue, ProcessComment(comment), true);
        }

        /// <summary>
        /// Return a double value from the specified section and key, if not found it will write the value.
        /// </summary>
        public double GetOrCreateDouble(string sectionName, string key, double defaultValue, List<string> defaultComments)
        {
            return ReadDouble(sectionName, key, defaultValue, defaultComments, true);
        }

        /// <summary>
        /// Return a date value from the specified section and key, if not found it will write the value.
        /// </summary>
        public DateTime GetOrCreateDate(string sectionName, string key, DateTime defaultValue)
        {
            return ReadDate(sectionName, key, defaultValue, null, true);
        }

        /// <summary>
        /// Return a date value from the specified section and key, if not found it will write the value.
        /// </summary>
        public DateTime GetOrCreateDate(string sectionName, string key, DateTime defaultValue, string comment)
        {
            return ReadDate(sectionName, key, defaultValue, ProcessComment(comment), true);
        }

        /// <summary>
        /// Return a date value from the specified section and key, if not found it will write the value.
        /// </summary>
        public DateTime GetOrCreateDate(string sectionName, string key, DateTime defaultValue, List<string> defaultComments)
        {
            return ReadDate(sectionName, key, defaultValue, defaultComments, true);
        }

        /// <summary>
        /// Get comments for an existing key in an existing section.
        /// </summary>
        public List<string> GetKeyComments(string sectionName, string key)
        {
            return ReadComments(sectionName, key);
        }

        /// <summary>
        /// Set comments for an existing key in an existing section.
        /// </summary>
        public void SetKeyComments(string sectionName, string key, string comment)
        {
            WriteComments(sectionName, key, ProcessComment(comment));
        }

        /// <summary>
        /// Set comments for an existing key in an existing section.
        /// </summary>
        public void SetKeyComments(string sectionName, string key, List<string> comments)
        {
            WriteComments(sectionName, key, comments);
        }

        /// <summary>
        /// Remove comments for an existing key in an existing section.
        /// </summary>
        public void RemoveKeyComments(string sectionName, string key)
        {
            DeleteComments(sectionName, key);
        }

        /// <summary>
        /// Get comments for an existing section.
        /// </summary>
        public List<string> GetSectionComments(string sectionName)
        {
            return ReadComments(sectionName);
        }

        /// <summary>
        /// Set comments for an existing section.
        /// </summary>
        public void SetSectionComments(string sectionName, string comment)
        {
            WriteComments(sectionName, ProcessComment(comment));
        }

        /// <summary>
        /// Set comments for an existing section.
        /// </summary>
        public void SetSectionComments(string sectionName, List<string> comments)
        {
            WriteComments(sectionName, comments);
        }

        /// <summary>
        /// Remove comments for an existing section.
        /// </summary>
        public void RemoveSectionComments(string sectionName)
        {
            DeleteComments(sectionName);
        }

        /// <summary>
        /// Merge the data in the current file with the existing Ini file.
        /// </summary>
        public void MergeFile(string globalIniFile)
        {
            // Load current file into memory
            LoadData(false);

            // The external file is read whole and parsed without writing to it. File.ReadAllText
            // throws if that file does not exist.
            var parser = new IniParser.Parser.IniDataParser();
            var otherIni = parser.Parse(File.ReadAllText(globalIniFile));

            // Combine files
            if (_data == null || string.IsNullOrWhiteSpace(_data.ToString()))
            {
                _data = otherIni;
            }
            else
            {
                // The current data is merged into the external data, so on conflicting keys the
                // values of the current file win.
                otherIni.Merge(_data);
                _data = otherIni;
            }

            // A merge can repeat the same comment lines, so they are deduplicated before saving to
            // stop the file growing on each merge.
            CleanDuplicatedComments(_data);

            // Save it to the same place
            SaveData();

            // Reload .ini file
            LoadData(true);
        }

        /// <summary>
        /// Merge the data in a Section in the current file with a specific section from an external file.
        /// </summary>
        public void MergeSection(string globalIniFile, string sectionName)
        {
            LoadData(false);

            // Unlike MergeFile, a missing current file starts from empty data here so that the
            // section can still be added.
            if (_data == null)
            {
                _data = new IniParser.Model.IniData();
            }

            var parser = new IniParser.Parser.IniDataParser();
            var otherIni = parser.Parse(File.ReadAllText(globalIniFile));

            // Combine the section from the external file with the current one
            if (_data.Sections.ContainsSection(sectionName))
            {
                // Only this section is combined. All other sections of the external file are
                // ignored.
                InternalMergeSection(_data[sectionName], otherIni[sectionName]);
            }
            else
            {
                // The external section is added as it is when the current file lacks it.
                _data.Sections.Add(otherIni.Sections.GetSectionData(sectionName));
            }

            CleanDuplicatedComments(_data);

            // Save it to the same place
            var fileParser = new IniParser.FileIniDataParser();
            fileParser.WriteFile(_iniFileName, _data, null);

            // Reload .ini file
            LoadData(true);
        }

        /// <summary>
        /// Do a special Merge that only updates sections that are present in the second,
        /// and updates keys inside a section when the have the same name.
        /// </summary>
        private static void InternalMergeSection(IniParser.Model.KeyDataCollection dest, IniParser.Model.KeyDataCollection src)
        {
            // Combine data use "src" as higher prio
            foreach (var srcData in src)
            {
                // A key already present keeps its value, and only the external comments are
                // appended. Keys that are only in the source are copied with their value and
                // comments.
                if (dest.ContainsKey(srcData.KeyName))
                {
                    // Update already existing keys (Do not delete "dest" comments!)
                    var destData = dest.GetKeyData(srcData.KeyName);
                    destData.Comments.AddRange(srcData.Comments);
                }
                else
                {
                    // This sets keyName and comments properly
                    dest.AddKey(srcData.KeyName);
                    dest.SetKeyData(srcData);
                }
            }
        }

        /// <summary>
        /// This method removes all duplicated comments (i.e same text), otherwise files
        /// grow bigger everytime we save them
        /// </summary>
        private static void CleanDuplicatedComments(IniParser.Model.IniData dataToClean)
        {
            // Clean keys in Global
            foreach (var key in dataToClean.Global)
            {
                // Global keys carry comments too, so they are cleaned as well as sectioned keys.
                CleanDuplicatedKeyComments(key);
            }

            // Clean section and keys in section
            foreach (var section in dataToClean.Sections)
            {
                // Deduplication keeps the first occurrence and the original order, e.g. [a, b, a]
                // becomes [a, b].
                CleanDuplicatedSectionComments(section);

                foreach (var key in section.Keys)
                {
                    CleanDuplicatedKeyComments(key);
                }
            }
        }

        /// <summary>
        /// Clean a list of comments removing duplicated strings
        /// </summary>
        private static void CleanDuplicatedSectionComments(IniParser.Model.SectionData sect)
        {
            if (sect.Comments == null || sect.Comments.Count == 0) return;

            var newComments = new List<string>();
            foreach (var comment in sect.Comments)
            {
                // Comparison is exact text, so lines that differ only in case or spacing are both
                // kept.
                if (!newComments.Contains(comment)) newComments.Add(comment);
            }

            sect.Comments.Clear();
            if (newComments.Count > 0)
            {
                sect.Comments.AddRange(newComments);
            }
        }

        /// <summary>
        /// Clean a list of comments removing duplicated strings
        /// </summary>
        private static void CleanDuplicatedKeyComments(IniParser.Model.KeyData key)
        {
            if (key.Comments == null || key.Comments.Count == 0) return;

            var newComments = new List<string>();
            foreach (var comment in key.Comments)
            {
                if (!newComments.Contains(comment)) newComments.Add(comment);
            }

            key.Comments.Clear();
            if (newComments.Count > 0)
            {
                key.Comments.AddRange(newComments);
            }
        }

        /// <summary>
        /// Deletes a specific key in a section from file
        /// </summary>
        public void RemoveKey(string sectionName, string key)
        {
            DeleteKey(sectionName, key);
        }

        /// <summary>
        /// Deletes a given section and all its data from file
        /// </summary>
        public void RemoveSection(string sectionName)
        {
            DeleteSection(sectionName);
        }

        /// <summary>
        /// Rename a key name
        /// </summary>
        public void RenameKey(string sectionName, string key, string newKey)
        {
            // Only the name changes. The value and comments stay with the key.
            LoadData(false);

            if (string.IsNullOrEmpty(sectionName))
            {
                if (_data.Global.ContainsKey(key))
                    _data.Global.GetKeyData(key).KeyName = newKey;
            }
            else
            {
                if (_data.Sections.ContainsSection(sectionName) && _data.Sections[sectionName].ContainsKey(key))
                {
                    _data.Sections[sectionName].GetKeyData(key).KeyName = newKey;
                }
            }

            // The key collections are indexed by the old name: reload to index the new one.
            SaveData();
            LoadData(true);
        }

        /// <summary>
        /// Rename section name
        /// </summary>
        public void RenameSection(string sectionName, string newSectionName)
        {
            // Cannot rename a non-section
            if (string.IsNullOrEmpty(sectionName)) throw new InvalidOperationException(CB_Config.Section_InvalidOperation);

            // Cannot rename to a non-section
            if (string.IsNullOrEmpty(newSectionName)) throw new InvalidOperationException(CB_Config.Section_InvalidOperation);

            LoadData(false);

            // Determines whether the specified section exists in the underlying sections collection
            if (_data.Sections.ContainsSection(sectionName))
            {
                var sections = _data.Sections.GetSectionData(sectionName);
                // Renaming to the same name is skipped, but the file is still saved below.
                if ((sectionName ?? "") != (newSectionName ?? ""))
                    sections.SectionName = newSectionName;
            }

            // The file is written even when the section was not found, then reloaded to index
            // the new name.
            SaveData();
            LoadData(true);
        }
        #endregion
    }
}
