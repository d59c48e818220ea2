/*
 * Holds a postal address with its contact details as thirteen strings, and builds display text
 * from them. Values come in through the constructors, the trimming Set methods or the two
 * SetCompleteAdresse overloads. They go out through the plain getters, the Formatted properties or
 * the fast serializer. The Formatted properties build on each other: AdresseSeuleFormatted and
 * CodePostalCommune feed AdresseCompleteFormatted, which the country and phone variants extend,
 * and FormatTelephone shapes every phone and fax number. CompareAdresse tests whether another
 * IAdresse names the same place, ignoring case, outer spaces and hyphens in the commune.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Runtime.Serialization;
using System.Security;
using System.Text;
using System.Xml.Serialization;
using GallaTor.DesignByContract;
using GallaTor.Extensions;
using GallaTor.FastSerializer;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Marked serializable. The private deserialization constructor and the GetObjectData override
    /// only forward to SerializableObject, while the class's own fields are written and read by the
    /// InternalSerializeOwnedData and InternalDeserializeOwnedData overrides.
    /// </summary>
    [Serializable]
    public sealed class Adresse: SerializableObject, IAdresse
    {
        #region constructeur par desérialisation

        /// <summary>
        /// Private, so no outside code can call it; it forwards info and context to
        /// SerializableObject and sets no field itself.
        /// </summary>
        private Adresse(SerializationInfo info, StreamingContext context)
            : base(info, context)
            // --- IL FAUT TOUJOURS SUPPRIMER LE [Serializable sur la classe dérivée et else constructeur de déserialisation
            // --- Il est hérité par la classe dérivée
        {
        }

        // --- IL FAUT TOUJOURS SUPPRIMER LE [Serializable sur la classe dérivée et else constructeur de déserialisation
        // --- Il est hérité par la classe dérivée
        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // This override writes nothing of its own; whatever goes into info is decided by
            // SerializableObject.
            base.GetObjectData(info, context);
        }

        #endregion constructeur par desérialisation

        #region Sérialisation - Désérialisation

        // A surcharger si il y a des données à sérialiser propre à l'objet
        // Ne pas oublier d'appeler base.SerializeOwnerData pour sérialiser les
        // données de l'objet dont l'appelant hérite
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            // A null writer is rejected before the base class writes anything, so nothing partial
            // reaches the stream.
            if (writer == null)
            {
                throw new ArgumentNullException("writer");
            }

            // --- Toujours appeler la classe de base
            base.InternalSerializeOwnedData(writer, context);

            // The thirteen fields are written in a fixed order that InternalDeserializeOwnedData
            // reads back one for one; adding, removing or reordering a field here without the same
            // change there shifts every later value into the wrong field.
            writer.WriteOptimized(_destinataire1);
            writer.WriteOptimized(_destinataire2);
            writer.WriteOptimized(_complementAdresse);
            writer.WriteOptimized(_adresseVoie);
            writer.WriteOptimized(_distributionSpeciale);
            writer.WriteOptimized(_codePostal);
            writer.WriteOptimized(_commune);
            writer.WriteOptimized(_pays);
            writer.WriteOptimized(_telephone1);
            writer.WriteOptimized(_telephone2);
            writer.WriteOptimized(_fax);
            writer.WriteOptimized(_mail);
            writer.WriteOptimized(_nomContact);
        }

        // A surcharger si il y a des données à sérialiser propre à l'objet
        // Ne pas oublier d'appeler base.SerializeOwnerData pour sérialiser les
        // données de l'objet dont l'appelant hérite
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            // As with the writer, the check runs before the base class reads any part of the
            // stream.
            if (reader == null)
            {
                throw new ArgumentNullException("reader");
            }

            // --- Toujours appeler la classe de base
            base.InternalDeserializeOwnedData(reader, context);

            // Read in exactly the order InternalSerializeOwnedData writes, and only after the base
            // class has read its own part, because that part comes first in the stream.
            _destinataire1 = reader.ReadOptimizedString();
            _destinataire2 = reader.ReadOptimizedString();
            _complementAdresse = reader.ReadOptimizedString();
            _adresseVoie = reader.ReadOptimizedString();
            _distributionSpeciale = reader.ReadOptimizedString();
            _codePostal = reader.ReadOptimizedString();
            _commune = reader.ReadOptimizedString();
            _pays = reader.ReadOptimizedString();
            _telephone1 = reader.ReadOptimizedString();
            _telephone2 = reader.ReadOptimizedString();
            _fax = reader.ReadOptimizedString();
            _mail = reader.ReadOptimizedString();
            _nomContact = reader.ReadOptimizedString();
        }

        #endregion Sérialisation - Désérialisation

        #region Variables membres

        private string _destinataire1;
        private string _destinataire2;
        private string _complementAdresse;
        private string _adresseVoie;
        private string _distributionSpeciale;
        private string _codePostal;
        private string _commune;
        private string _pays;
        private string _telephone1;
        private string _telephone2;
        private string _fax;
        private string _mail;
        private string _nomContact;

        #endregion Variables membres

        #region Constructeur(s)

        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        public Adresse()
        {
            // Every field starts as an empty string rather than null, which matters because the
            // formatting properties and CompareAdresse call Trim and ToUpper on the fields
            // directly.
            _destinataire1 = string.Empty;
            _destinataire2 = string.Empty;
            _complementAdresse = string.Empty;
            _adresseVoie = string.Empty;
            _distributionSpeciale = string.Empty;
            _codePostal = string.Empty;
            _commune = string.Empty;
            _pays = string.Empty;
            _telephone1 = string.Empty;
            _telephone2 = string.Empty;
            _fax = string.Empty;
            _mail = string.Empty;
            _nomContact = string.Empty;
        }

        /// <summary>
        /// Constructeur avec l'interface IAdresse pour le code postal et pour la commune
        /// </summary>
        /// <param name="adr"></param>
        public Adresse(IAdresse adr)
        {
            // Goes through SetCompleteAdresse, so a null adr throws ArgumentNullException and the
            // thirteen values are copied as returned, untrimmed.
            SetCompleteAdresse(adr);
        }

        /// <summary>
        /// Constructeur avec l'interface ISimpleAdresse pour le code postal et pour la commune
        /// et une variable string pour le Pays
        /// </summary>
        /// <param name="adr"></param>
        /// <param name="pays"></param>
        public Adresse(ISimpleAdresse adr, string pays)
        {
            // NomComplet becomes Destinataire1, Adresse1 the street line and Adresse2 the special
            // distribution line, while Destinataire2 and ComplementAdresse are left empty and the
            // country comes from the separate pays argument.
            SetCompleteAdresse(adr, pays);
        }

        public Adresse(string dest1, string dest2, string complAdr, string adrVoie, string distSpec, string cPostal, string commune, string pays, string tel1, string tel2, string fax, string mail, string nomContact)
        {
            // Values are stored as given and untrimmed, with null replaced by an empty string. The
            // Set methods also trim their input, but this constructor does not.
            _destinataire1 = dest1 ?? string.Empty;
            _destinataire2 = dest2 ?? string.Empty;
            _complementAdresse =  complAdr ?? string.Empty;
            _adresseVoie = adrVoie ?? string.Empty;
            _distributionSpeciale = distSpec ?? string.Empty;
            _codePostal = cPostal ?? string.Empty;
            _commune = commune ?? string.Empty;
            _pays = pays ?? string.Empty;
            _telephone1 = tel1 ?? string.Empty;
            _telephone2 = tel2 ?? string.Empty;
            _fax = fax ?? string.Empty;
            _mail = mail ?? string.Empty;
            _nomContact = nomContact ?? string.Empty;
        }

        #endregion Constructeur(s)

        #region Accesseurs

        /// <summary>
        /// The plain getters return stored values unchanged; trimming and layout happen only in the
        /// Formatted properties.
        /// </summary>
        public string Destinataire1
        {
            get { return _destinataire1; }
        }

        public string Destinataire2
        {
            get { return _destinataire2; }
        }

        public string ComplementAdresse
        {
            get { return _complementAdresse; }
        }

        public string AdresseVoie
        {
            get { return _adresseVoie; }
        }

        public string DistributionSpeciale
        {
            get { return _distributionSpeciale; }
        }

        public string CodePostal
        {
            get { return _codePostal; }
        }

        public string Commune
        {
            get { return _commune; }
        }

        public string CodePostalCommune
        {
            // Joins code and commune with one space, then trims, so a missing part leaves no stray
            // space: "75001" and "Paris" give "75001 Paris", an empty code with "Paris" gives
            // "Paris", and both empty give an empty string.
            get { return (_codePostal + " " + _commune).Trim(); }
        }

        public string Pays
        {
            get { return _pays; }
        }

        public string Telephone1
        {
            get { return _telephone1; }
        }

        public string Telephone1Formatted
        {
            // All three Formatted number properties go through FormatTelephone, so a ten-character
            // number shows as dotted pairs and anything else comes back as stored.
            get { return FormatTelephone(_telephone1); }
        }

        public string Telephone2
        {
            get { return _telephone2; }
        }

        public string Telephone2Formatted
        {
            get { return FormatTelephone(_telephone2); }
        }

        public string Fax
        {
            get { return _fax; }
        }

        public string FaxFormatted
        {
            get { return FormatTelephone(_fax); }
        }

        public string Mail
        {
            get { return _mail; }
        }

        public string AdresseSeuleFormatted
        {
            get
            {
                // Builds the street block from the complement, street and special distribution
                // lines in that order, each trimmed and skipped when blank. A line break goes in
                // only between two present lines: street "12 rue X" and distribution "BP 5" with
                // no complement give "12 rue X", a newline, then "BP 5".
                var sb = new StringBuilder();

                if (!string.IsNullOrEmpty(_complementAdresse.Trim()))
                {
                    sb.Append(_complementAdresse.Trim());
                }
                if (!string.IsNullOrEmpty(_adresseVoie.Trim()))
                {
                    if (sb.Length > 0)
                    {
                        sb.AppendLine();
                    }

                    sb.AppendFormat("{0}", _adresseVoie.Trim());
                }
                if (!string.IsNullOrEmpty(_distributionSpeciale.Trim()))
                {
                    if (sb.Length > 0)
                    {
                        sb.AppendLine();
                    }

                    sb.AppendFormat("{0}", _distributionSpeciale.Trim());
                }

                return sb.ToString();
            }
        }

        public string AdresseCompleteFormatted
        {
            get
            {
                // Stacks the two recipient lines, the street block and the CodePostalCommune line,
                // dropping any that are blank after trimming; the country is left to the AvecPays
                // variant.
                var sb = new StringBuilder();

                if (!string.IsNullOrEmpty(_destinataire1.Trim()))
                {
                    sb.Append(_destinataire1.Trim());
                }
                if (!string.IsNullOrEmpty(_destinataire2.Trim()))
                {
                    if (sb.Length > 0)
                    {
                        sb.AppendLine();
                    }

                    sb.AppendFormat("{0}", _destinataire2.Trim());
                }
                // The street block may itself span several lines; Trim removes only its outer
                // whitespace, so its inner line breaks stay.
                if (!string.IsNullOrEmpty(AdresseSeuleFormatted.Trim()))
                {
                    if (sb.Length > 0)
                    {
                        sb.AppendLine();
                    }

                    sb.AppendFormat("{0}", AdresseSeuleFormatted.Trim());
                }
                if (!string.IsNullOrEmpty(CodePostalCommune.Trim()))
                {
                    if (sb.Length > 0)
                    {
                        sb.AppendLine();
                    }

                    sb.AppendFormat("{0}", CodePostalCommune.Trim());
                }

                return sb.ToString();
            }
        }

        public string AdresseCompleteAvecPaysFormatted
        {
            get
            {
                // Puts the trimmed country on its own line after AdresseCompleteFormatted; when
                // the address part is empty the country alone is returned, with no leading line
                // break.
                var sb = new StringBuilder();

                sb.Append(AdresseCompleteFormatted);
                if (!string.IsNullOrEmpty(_pays.Trim()))
                {
                    if (sb.Length > 0)
                    {
                        sb.AppendLine();
                    }

                    sb.AppendFormat("{0}", _pays.Trim());
                }

                return sb.ToString();
            }
        }

        public string AdresseCompleteTelFaxFormatted
        {
            get
            {
                // Adds TelephonesFaxFormatted under the address, which can be one or two lines
                // (phones, then fax); no country line is included here.
                var sb = new StringBuilder();

                sb.Append(AdresseCompleteFormatted);
                if (!string.IsNullOrEmpty(TelephonesFaxFormatted))
                {
                    if (sb.Length > 0)
                    {
                        sb.AppendLine();
                    }

                    sb.AppendFormat("{0}", TelephonesFaxFormatted);
                }

                return sb.ToString();
            }
        }

        public string AdresseCompleteAvecPaysTelFaxFormatted
        {
            get
            {
                // Combines both extensions: address, then country, then the phone and fax lines,
                // each preceded by a line break only when something already comes before it.
                var sb = new StringBuilder();

                sb.Append(AdresseCompleteAvecPaysFormatted);
                if (!string.IsNullOrEmpty(TelephonesFaxFormatted))
                {
                    if (sb.Length > 0)
                    {
                        sb.AppendLine();
                    }

                    sb.AppendFormat("{0}", TelephonesFaxFormatted);
                }

                return sb.ToString();
            }
        }

        public string NomContact
        {
            get { return _nomContact; }
        }

        public string TelephonesFormatted
        {
            get
            {
                // Collects the formatted numbers whose stored value is not null or empty and
                // prefixes them with "Tel : ". Two are joined by two spaces, a dash and two
                // spaces, as in "Tel : 01.23.45.67.89  -  09.87.65.43.21"; one gives "Tel :
                // 01.23.45.67.89"; none gives an empty string.
                var telFormatted = new List<string>();

                if (!string.IsNullOrEmpty(Telephone1))
                {
                    telFormatted.Add(Telephone1Formatted);
                }
                if (!string.IsNullOrEmpty(Telephone2))
                {
                    telFormatted.Add(Telephone2Formatted);
                }

                if (telFormatted.Count == 2)
                {
                    return "Tel : " + telFormatted[0] + "  -  " + telFormatted[1];
                }
                if (telFormatted.Count == 1)
                {
                    return "Tel : " + telFormatted[0];
                }

                return string.Empty;
            }
        }
        
        public string TelephonesFaxFormatted
        {
            get
            {
                // The phone line comes first and the fax goes on the next line as "Fax : " plus
                // its formatted number; the fax is skipped when blank after trimming, and with no
                // phones it stands alone with no leading break.
                var sb = new StringBuilder();

                if (!string.IsNullOrEmpty(TelephonesFormatted))
                {
                    sb.Append(TelephonesFormatted);
                }
                if (!string.IsNullOrEmpty(_fax.Trim()))
                {
                    if (sb.Length > 0)
                    {
                        sb.AppendLine();
                    }

                    sb.Append("Fax : " + FaxFormatted);
                }

                return sb.ToString();
            }
        }

        #endregion Accesseurs

        #region Méthodes d'Affectation

        public void SetDestinataire1(string dest1)
        {
            // Every Set method stores an empty string for null or empty input and otherwise trims,
            // so "  Lyon  " is stored as "Lyon" and a whitespace-only value becomes empty.
            _destinataire1 = string.IsNullOrEmpty(dest1) ? string.Empty : dest1.Trim();
        }

        public void SetDestinataire2(string dest2)
        {
            _destinataire2 = string.IsNullOrEmpty(dest2) ? string.Empty : dest2.Trim();
        }

        public void SetComplementAdresse(string complAdr)
        {
            _complementAdresse = string.IsNullOrEmpty(complAdr) ? string.Empty : complAdr.Trim();
        }

        public void SetAdresseVoie(string adresVoie)
        {
            _adresseVoie = string.IsNullOrEmpty(adresVoie) ? string.Empty : adresVoie.Trim();
        }

        public void SetDistributionSpeciale(string distSpec)
        {
            _distributionSpeciale = string.IsNullOrEmpty(distSpec) ? string.Empty : distSpec.Trim();
        }

        public void SetCodePostal(string cPost)
        {
            _codePostal = string.IsNullOrEmpty(cPost) ? string.Empty : cPost.Trim();
        }

        public void SetCommune(string com)
        {
            _commune = string.IsNullOrEmpty(com) ? string.Empty : com.Trim();
        }

        public void SetPays(string pays)
        {
            _pays = string.IsNullOrEmpty(pays) ? string.Empty : pays.Trim();
        }

        public void SetTelephone1(string tel1)
        {
            _telephone1 = string.IsNullOrEmpty(tel1) ? string.Empty : tel1.Trim();
        }

        public void SetTelephone2(string tel2)
        {
            _telephone2 = string.IsNullOrEmpty(tel2) ? string.Empty : tel2.Trim();
        }

        public void SetFax(string fax)
        {
            _fax = string.IsNullOrEmpty(fax) ? string.Empty : fax.Trim();
        }

        public void SetMail(string mail)
        {
            _mail = string.IsNullOrEmpty(mail) ? string.Empty : mail.Trim();
        }

        public void SetNomContact(string nomContact)
        {
            _nomContact = string.IsNullOrEmpty(nomContact) ? string.Empty : nomContact.Trim();
        }

        public void SetCompleteAdresse(IAdresse adr)
        {
            if (adr == null)
            {
                throw new ArgumentNullException("adr");
            }

            // Copies each of the thirteen properties exactly as adr returns them, without the
            // trimming of the single Set methods and without the null replacement done by the
            // ISimpleAdresse overload.
            _destinataire1 = adr.Destinataire1;
            _destinataire2 = adr.Destinataire2;
            _complementAdresse = adr.ComplementAdresse;
            _adresseVoie = adr.AdresseVoie;
            _distributionSpeciale = adr.DistributionSpeciale;
            _codePostal = adr.CodePostal;
            _commune = adr.Commune;
            _pays = adr.Pays;
            _telephone1 = adr.Telephone1;
            _telephone2 = adr.Telephone2;
            _fax = adr.Fax;
            _mail = adr.Mail;
            _nomContact = adr.NomContact;
        }

        public void SetCompleteAdresse(ISimpleAdresse adr, string pays)
        {
            if (adr == null)
            {
                throw new ArgumentNullException("adr");
            }

            // Every field is replaced, including the two that ISimpleAdresse has no counterpart
            // for, which are cleared; nulls from adr or pays become empty strings and nothing is
            // trimmed.
            _destinataire1 = adr.NomComplet ?? string.Empty;
            _destinataire2 = string.Empty;
            _complementAdresse = string.Empty;
            _adresseVoie = adr.Adresse1 ?? string.Empty;
            _distributionSpeciale = adr.Adresse2 ?? string.Empty;
            _codePostal = adr.CodePostal ?? string.Empty;
            _commune = adr.Commune ?? string.Empty;
            _pays = pays ?? string.Empty;
            _telephone1 = adr.Telephone1 ?? string.Empty;
            _telephone2 = adr.Telephone2 ?? string.Empty;
            _fax = adr.Fax ?? string.Empty;
            _mail = adr.Mail ?? string.Empty;
            _nomContact = adr.NomContact ?? string.Empty;
        }

        #endregion Méthodes d'Affectation

        private static string NormalizeCommune(string commune)
        {
            string normalized;

            // Turns each hyphen into a space so compound names match whether written with hyphens
            // or spaces: "Saint-Denis" and "Saint Denis" both become "Saint Denis" before
            // upper-casing.
            normalized = commune.Replace("-", " ");
            return normalized;
        }

        // Vérification si 2 adresses sont équivalentes
        // car pas possible de comparer les objets sérialisés
        public bool CompareAdresse(IAdresse otherAdresse)
        {
            // Checks eight fields: both recipients, complement, street, special distribution,
            // postal code, commune and country. Phones, fax, mail and contact name are not
            // compared. Each pair is upper-cased with the current culture and trimmed, and the
            // first mismatch returns false.
            if (otherAdresse == null)
            {
                throw new ArgumentNullException("otherAdresse");
            }

            // Only leading and trailing spaces are ignored, so a doubled space inside a value
            // still counts as a difference.
            if (_destinataire1.ToUpper(CultureInfo.CurrentCulture).Trim() !=
               otherAdresse.Destinataire1.ToUpper(CultureInfo.CurrentCulture).Trim())
            {
                return false;
            }
            if (_destinataire2.ToUpper(CultureInfo.CurrentCulture).Trim() !=
            otherAdresse.Destinataire2.ToUpper(CultureInfo.CurrentCulture).Trim())
            {
                return false;
            }
            if (this._complementAdresse.ToUpper(CultureInfo.CurrentCulture).Trim() !=
            otherAdresse.ComplementAdresse.ToUpper(CultureInfo.CurrentCulture).Trim())
            {
                return false;
            }
            if (this._adresseVoie.ToUpper(CultureInfo.CurrentCulture).Trim() !=
            otherAdresse.AdresseVoie.ToUpper(CultureInfo.CurrentCulture).Trim())
            {
                return false;
            }
            if (this._distributionSpeciale.ToUpper(CultureInfo.CurrentCulture).Trim() !=
            otherAdresse.DistributionSpeciale.ToUpper(CultureInfo.CurrentCulture).Trim())
            {
                return false;
            }
            if (this._codePostal.ToUpper(CultureInfo.CurrentCulture).Trim() !=
            otherAdresse.CodePostal.ToUpper(CultureInfo.CurrentCulture).Trim())
            {
                return false;
            }
            // Only the commune gets hyphen normalization, so "SAINT-DENIS" equals " saint denis ",
            // while a hyphen in the street line still counts as different from a space.
            var normalizedCommune = NormalizeCommune(this._commune).ToUpper(CultureInfo.CurrentCulture).Trim();
            var normalizedOtherCommune = NormalizeCommune(otherAdresse.Commune).ToUpper(CultureInfo.CurrentCulture).Trim();

            if (normalizedCommune != normalizedOtherCommune)
            {
                return false;
            }
            if (this._pays.ToUpper(CultureInfo.CurrentCulture).Trim() !=
            otherAdresse.Pays.ToUpper(CultureInfo.CurrentCulture).Trim())
            {
                return false;
            }

            return true;
        }


        #region private

        /// <summary>
        /// Formats a number as five dot-separated pairs. The value is trimmed and its dots removed
        /// first, so "0123456789", " 01.23.45.67.89 " and "01.2345.6789" all give "01.23.45.67.89".
        /// </summary>
        private static string FormatTelephone(string tel)
        {
            if (string.IsNullOrEmpty(tel))
            {
                return string.Empty;
            }

            var tmpTel = tel.Trim().Replace(".", "");

            // Any other length after cleanup, such as "+33123456789" with twelve characters or a
            // number with inner spaces, returns the input exactly as passed, untrimmed and with
            // its dots.
            if (tmpTel.Length != 10)
            {
                return tel;
            }

            // Exactly ten characters remain, cut at offsets 0, 2, 4, 6 and 8; the pairs are taken
            // as they are, whether or not they are digits.
            return tmpTel.Substring(0, 2) + "." +
                   tmpTel.Substring(2, 2) + "." +
                   tmpTel.Substring(4, 2) + "." +
                   tmpTel.Substring(6, 2) + "." +
                   tmpTel.Substring(8, 2);
        }

        #endregion private
    }
}
