using GallaTor.Extensions;
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;

namespace GallaTor.Update
{
    /// <summary> Correspond à un fichier </summary>
    public sealed class FichierPublication
    {
        /// <summary> initialisation du fichier </summary>
        /// <param name="file">Fichier à contrôler</param>
        /// <param name="rootDirectory">Répertoire racine de recherche</param>
        public FichierPublication(FileInfo file, DirectoryInfo rootDirectory)
        {
            if (file == null)
            {
                throw new ArgumentNullException("file");
            }
            if (rootDirectory == null)
            {
                throw new ArgumentNullException("rootDirectory");
            }

            // ATTENTION le nom du fichier est la clé primaire
            // si deux fichiers ont le même chemin relatif comme _PARAM_X_\_Debug_\GallaTor.Update.xml
            // et _PARAM_X_\GallaTor.Update.xml, le deuxième va être rejeté avec une erreur du type add in dictonary déjà inclut

            CheminRelatif = file.FullName.Replace(rootDirectory.FullName, String.Empty).Replace(file.Name, String.Empty);
            NomFichier = file.Name;
            Id = CheminRelatif + NomFichier;
            DateModification = file.LastWriteTimeUtc;
            Taille = file.Length;
            MD5Hash = file.ToMD5Hash();
            ExtensionFichier = file.Extension;
        }

        /// <summary> Re-hydrate the object from the row of datas </summary>
        public FichierPublication(DataRow dRow)
        {
            if (dRow == null)
            {
                throw new ArgumentNullException("dRow");
            }

            Id = dRow["ID"].ToString();
            CheminRelatif = dRow["CheminRelatif"].ToString();
            NomFichier = dRow["NomFichier"].ToString();
            object dateModif = dRow["DateModif"];
            DateModification = dateModif is DateTime date ? date : DateTime.Parse(dateModif.ToString(), CultureInfo.InvariantCulture);
            Taille = long.Parse(dRow["Taille"].ToString(), CultureInfo.InvariantCulture);
            MD5Hash = dRow["MD5Hash"].ToString();
            ExtensionFichier = dRow["ExtensionFichier"].ToString();
        }

        /// <summary> Conrrespond à : CheminRelatif + NomFichier </summary>
        public string Id { get; private set; }

        public string CheminRelatif { get; private set; }

        public string NomFichier { get; private set; }

        public DateTime DateModification { get; private set; }

        public long Taille { get; private set; }

        public string MD5Hash { get; private set; }

        /// <summary> ".xls"; ".doc"; ... </summary>
        public string ExtensionFichier { get; private set; }

        public DataRow GetRow(DataTable tb)
        {
            if (tb == null)
            {
                throw new ArgumentNullException("tb");
            }

            DataRow retour = tb.NewRow();
            retour["ID"] = Id;
            retour["CheminRelatif"] = CheminRelatif;
            retour["NomFichier"] = NomFichier;
            retour["DateModif"] = DateModification;
            retour["Taille"] = Taille;
            retour["MD5Hash"] = MD5Hash;
            retour["ExtensionFichier"] = ExtensionFichier;
            return retour;
        }
    }

    internal sealed class FichierPublicationDictionary : Dictionary<string, FichierPublication>
    {
    }
}
