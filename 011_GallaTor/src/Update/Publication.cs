using GallaTor.Extensions;
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text.RegularExpressions;

namespace GallaTor.Update
{
    /// <summary> Une publication est un ensemble de fichiers </summary>
    public sealed class Publication
    {
        private PublicationCatalog _catalog;
        private readonly string _appName;

        public event EventHandler<FileProcessEventArgs> FileProcessed;

        private void OnFileProcessed(FileProcessEventArgs e)
        {
            EventHandler<FileProcessEventArgs> handler = FileProcessed;
            handler?.Invoke(this, e);
        }

        /// <summary> Initialisation d'une publication qui sera chargé depuis le fichier xml ou zip </summary>
        /// <param name="appName">Nom de l'application sans l'extension</param>
        public Publication(String appName)
        {
            _appName = appName;
            _catalog = null;
        }

        /// <summary> Initialisation d'un object Publication à partir des caractéristiques d'un répertoire
        /// </summary>
        /// <param name="appName">Nom de l'application sans l'extension</param>
        /// <param name="dir">Repertoire à vérifier</param>
        /// <param name="allowedExtensions">Extensions dont on veut indexer les fichiers</param>
        internal Publication(String appName, DirectoryInfo dir, IEnumerable<ExtensionPublication> allowedExtensions)
        {
            _appName = appName;

            if (dir == null)
            {
                throw new ArgumentNullException("dir");
            }

            if (allowedExtensions == null)
            {
                throw new ArgumentNullException("allowedExtensions");
            }

            if (!dir.Exists)
            {
                throw new InvalidOperationException(CB_Update.Publication_SaveFilesTo_DirNotExists.ToFormatInvariant(dir.FullName));
            }

            var enumAllowedExtensions = new List<string>();
            foreach (var ext in allowedExtensions)
            {
                enumAllowedExtensions.Add(ext.Extension);
            }

            _catalog = new PublicationCatalog(dir.GetFiles("*.*", SearchOption.AllDirectories), dir, enumAllowedExtensions, null);
            _catalog.ProcessFiles();
        }

        /// <summary> "Name_Update.zip" et non pas le nom de l'application </summary>
        public string ZipFileName
        {
            get { return "{0}_Update.zip".ToFormatInvariant(_appName); }
        }

        public string XmlFileName
        {
            get { return "{0}.xml".ToFormatInvariant(_appName); }
        }

        /// <summary> Retourne la liste des fichiers à publiquer. </summary>
        public IEnumerable<FichierPublication> Files
        {
            get
            {
                if (_catalog == null)
                {
                    return null;
                }

                return _catalog.Files;
            }
        }

        /// <summary> Retourne la liste des extensions de fichiers à intégrer </summary>
        public IEnumerable<ExtensionPublication> Extensions
        {
            get
            {
                if (_catalog == null)
                {
                    return null;
                }

                return _catalog.Extensions;
            }
        }

        /// <summary> Chargement depuis le zip </summary>
        /// <param name="zFile"></param>
        public void LoadZipFile(FileInfo zFile)
        {
            if (zFile == null)
            {
                throw new ArgumentNullException("zFile");
            }

            if (!zFile.Exists)
            {
                throw new InvalidOperationException(CB_Update.Publication_LoadZipFile_ZipNotExists.ToFormat(zFile.FullName));
            }

            var tempDir = Path.Combine(Path.GetTempPath(), "CBUpdate");

            var xFile = new FileInfo(Path.Combine(tempDir, XmlFileName));
            if (xFile.Exists)
            {
                xFile.Delete();
            }

            if (!Directory.Exists(tempDir))
            {
                Directory.CreateDirectory(tempDir);
            }

            using (var archive = ZipFile.OpenRead(zFile.FullName))
            {
                archive.ExtractToDirectory(tempDir);
            }

            xFile.Refresh();
            if (!xFile.Exists)
            {
                throw new InvalidOperationException(CB_Update.Publication_LoadZipFile_ConfigFileNotExists.ToFormat(xFile.FullName));
            }

            _catalog = new PublicationCatalog(xFile, _appName);

            xFile.Delete();
            Directory.Delete(tempDir, true);
        }

        /// <summary> Chargement depuis le XML </summary>
        /// <param name="xFile"></param>
        public void LoadXmlFile(FileInfo xFile)
        {
            if (xFile == null)
            {
                throw new ArgumentNullException("xFile");
            }

            if (!xFile.Exists)
            {
                throw new InvalidOperationException(CB_Update.Publication_LoadZipFile_ConfigFileNotExists.ToFormat(xFile.FullName));
            }

            _catalog = new PublicationCatalog(xFile, _appName);
        }

        /// <summary> Sauvegarde de l'arborescense vers le fichier XML </summary>
        /// <param name="dir">Repertoire racine à sauvegarder</param>
        /// <param name="allowedExtensions">Extensions dont on veut indexer les fichiers</param>
        /// <param name="publishAppDir">Path du dossier où l'application est installée en production</param>
        public void SaveFilesToXml(DirectoryInfo dir, IEnumerable<String> allowedExtensions, DirectoryInfo publishAppDir)
        {
            if (dir == null)
            {
                throw new ArgumentNullException("dir");
            }

            if (allowedExtensions == null)
            {
                throw new ArgumentNullException("allowedExtensions");
            }

            if (publishAppDir == null)
            {
                throw new ArgumentNullException("publishAppDir");
            }

            dir.Refresh();
            if (!dir.Exists)
            {
                throw new InvalidOperationException(CB_Update.Publication_SaveFilesTo_DirNotExists.ToFormatInvariant(dir.FullName));
            }

            publishAppDir.Refresh();
            if (!publishAppDir.Exists)
            {
                throw new InvalidOperationException(CB_Update.Publication_SaveFilesTo_PublishDirNotExists.ToFormatInvariant(publishAppDir.FullName));
            }

            _catalog = new PublicationCatalog(dir.GetFiles("*.*", SearchOption.AllDirectories), dir, allowedExtensions, publishAppDir);

            _catalog.FileProcessed += Handle_FileProcessed;
            _catalog.ProcessFiles();
            _catalog.FileProcessed -= Handle_FileProcessed;

            _catalog.BuildXmlFile(dir, _appName);
        }

        /// <summary> Sauvegarde dans un fichier nommé NomApplication_Update.zip </summary>
        /// <param name="dir">Repertoire racine à sauvegarder</param>
        /// <param name="allowedExtensions">Extensions dont on veut indexer les fichiers</param>
        /// <param name="publishAppDir">Path du dossier où l'application est installée en production</param>
        public void SaveFilesToZip(DirectoryInfo dir, IEnumerable<String> allowedExtensions, DirectoryInfo publishAppDir)
        {
            if (dir == null)
            {
                throw new ArgumentNullException("dir");
            }

            if (allowedExtensions == null)
            {
                throw new ArgumentNullException("allowedExtensions");
            }

            if (publishAppDir == null)
            {
                throw new ArgumentNullException("publishAppDir");
            }

            dir.Refresh();
            if (!dir.Exists)
            {
                throw new InvalidOperationException(CB_Update.Publication_SaveFilesTo_DirNotExists.ToFormatInvariant(dir.FullName));
            }

            publishAppDir.Refresh();
            if (!publishAppDir.Exists)
            {
                throw new InvalidOperationException(CB_Update.Publication_SaveFilesTo_PublishDirNotExists.ToFormatInvariant(publishAppDir.FullName));
            }

            _catalog = new PublicationCatalog(dir.GetFiles("*.*", SearchOption.AllDirectories), dir, allowedExtensions, publishAppDir);

            _catalog.FileProcessed += Handle_FileProcessed;
            _catalog.ProcessFiles();
            _catalog.FileProcessed -= Handle_FileProcessed;

            FileInfo xFile = _catalog.BuildXmlFile(dir, _appName);

            var zipFile = new FileInfo(Path.Combine(dir.FullName, ZipFileName));
            zipFile.Refresh();
            if (zipFile.Exists)
            {
                zipFile.Delete();
            }

            using (ZipArchive archive = ZipFile.Open(zipFile.FullName, ZipArchiveMode.Create))
            {
                archive.CreateEntryFromFile(xFile.FullName, xFile.Name);
            }

            xFile.Delete();
        }

        private void Handle_FileProcessed(object sender, FileProcessEventArgs e)
        {
            OnFileProcessed(e);
        }

        #region ----- COMPARAISON -----

        /// <summary> Compare cette publication avec la publication en paramètre. </summary>
        /// <param name="localPublication">Publication locale</param>
        /// <param name="referencePublication"></param>
        /// <param name="ignorePathOrExt">Extension ou chemin à ignorer lors de la comparaison</param>
        /// <param name="updateProgramName">Nom de l'exécutable de mise à jour.</param>
        /// <param name="updateConfigFileName">Nom du fichier de mise à jour</param>
        /// <returns>Retourne l'action à éffectuer</returns>
        internal static ActionPublication Compare(Publication localPublication, Publication referencePublication, IEnumerable<String> ignorePathOrExt, String updateProgramName, String updateConfigFileName)
        {
            if (localPublication == null)
            {
                throw new ArgumentNullException("localPublication");
            }

            if (referencePublication == null)
            {
                throw new ArgumentNullException("referencePublication");
            }

            var retour = new ActionPublication();

            // 1er parcours en 0(n)
            foreach (FichierPublication fPubli in referencePublication.Files)
            {
                // les fichiers CBUpdate et le fichier de config propre au programme en cours seront mis à jour à la fin de la MAJ
                if (!fPubli.NomFichier.Contains(updateProgramName) && !fPubli.NomFichier.Contains(updateConfigFileName))
                {
                    if (localPublication.FileExists(fPubli))
                    {
                        if (!localPublication.FileIsEqal(fPubli))
                        {
                            retour.FichiersACharger.Add(fPubli.Id);
                        }
                    }
                    else //le fichier n'existe pas, on doit le charger
                    {
                        retour.FichiersACharger.Add(fPubli.Id);
                    }
                }
            }

            // 2nd parcours en 0(m)
            foreach (FichierPublication fPubli in localPublication.Files)
            {
                if (!referencePublication.FileExists(fPubli) && !fPubli.NomFichier.Contains(updateProgramName) && !fPubli.NomFichier.Contains(updateConfigFileName))
                {
                    //  comparaison pour savoir si le fichier appartient à un chemin ou à une extension ignorée
                    var isIgnored = false;
                    if (ignorePathOrExt != null)
                    {
                        foreach (var ignoreItem in ignorePathOrExt)
                        {
                            Regex regPath = StringExtensions.FilePatternToRegex(ignoreItem);
                            if (regPath.IsMatch(fPubli.Id))
                            {
                                isIgnored = true;
                                break;
                            }
                        }
                    }

                    if (!isIgnored)
                    {
                        retour.FichiersASupprimer.Add(fPubli.Id);
                    }
                }
            }

            return retour;
        }

        /// <summary> Retourne True si une instance du fichier existe comparaison par son identifiant composé
        /// du chemin relatif et du nom du fichier </summary>
        /// <param name="file">Fichier à évaluer</param>
        private bool FileExists(FichierPublication file)
        {
            if (file == null)
            {
                throw new ArgumentNullException("file");
            }

            return _catalog.FilesDictionary.ContainsKey(file.Id.ToLowerInvariant());
        }

        /// <summary> Retourne True si les fichiers son identiques en comparant leur taille et leur MD5Hash </summary>
        /// <param name="file">Fichier de référence à évaluer</param>
        private bool FileIsEqal(FichierPublication file)
        {
            if (file == null)
            {
                throw new ArgumentNullException("file");
            }

            if (!_catalog.FilesDictionary.ContainsKey(file.Id.ToLowerInvariant()))
            {
                return false;
            }

            bool first = true;
            FichierPublication localFile = _catalog.FilesDictionary[file.Id.ToLowerInvariant()];

            if ((localFile.MD5Hash ?? "") != (file.MD5Hash ?? "")) //test la clé de hashage
            {
                first = false;
            }

            if (localFile.Taille != file.Taille) //test la taille
            {
                first = false;
            }

            return first;
        }

        #endregion
    }
}
