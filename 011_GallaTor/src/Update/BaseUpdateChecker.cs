using GallaTor.Common;
using GallaTor.Extensions;
using GallaTor.UI.Core;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Text;

namespace GallaTor.Update
{
    /// <summary> Cette classe permet de vérifier si la version de l'application courante doit être mise à jour </summary>
    public abstract class BaseUpdateChecker
    {
        /// <summary> FormSplash </summary>
        private IDisposable _splashForm;

        /// <summary> Initialisation </summary>
        /// <param name="nomProgramme"></param>
        /// <param name="sourceDirectory"></param>
        /// <param name="splashForm">FormSplashApp</param>
        protected BaseUpdateChecker(string nomProgramme, DirectoryInfo sourceDirectory, IDisposable splashForm)
        {
            NomProgramme = nomProgramme;
            SourceDirectory = sourceDirectory;
            _splashForm = splashForm;

            ActionFromLastCheck = null;
        }

        /// <summary> GallaTor.Update </summary>
        protected abstract string UpdateProgramName { get; }

        /// <summary> Update.Xml </summary>
        protected abstract string UpdateConfigFileName { get; }

        /// <summary> Force le téléchargement d'une application </summary>
        protected abstract bool ForceToUpdate { get; }

        /// <summary> Liste de path ou d'extension à ignorer lors de la verification </summary>
        protected abstract IEnumerable<string> IgnorePathOrExt { get; }

        /// <summary> Indique s'il faut exécuter l'updateprogram </summary>
        protected abstract bool RunUpdateProg { get; }

        /// <summary> Retourne l'action effectué lors de la dernière utilisation de la méthode check </summary>
        public ActionPublication ActionFromLastCheck { get; private set; }

        /// <summary> Ce programme sera inscrit comme programme de référence </summary>
        protected string NomProgramme { get; private set; }

        /// <summary> Répertoire source où sont conservées les mises à jour Ce répertoire correspond
        /// généralement à un répertoire réseau partagé avec tous les utilisateurs </summary>
        protected DirectoryInfo SourceDirectory { get; private set; }

        /// <summary>Détermine si on l'on est en mode TestUnitaire ou non</summary>
        /// <remarks>
        /// Ce paramètre est obligatoire, car le nom de la commande est inscrit dans le fichier Updated.xml
        /// Lors d'un test AUTO le nom de l'application est aléatoire
        /// C'est pourquoi dans ce cas la valeur sera toujours GallaTor.Update
        /// </remarks>
        protected virtual bool IsUnitTesting => false;

        /// <summary>Répertoire local dans lequel l'application est installée</summary>
        protected virtual DirectoryInfo LocalBaseDirectory
        {
            get { return new DirectoryInfo(Directory.GetCurrentDirectory()); }
        }

        /// <summary>liste les extensions que l'on veut publier</summary>
        protected virtual IEnumerable<ExtensionPublication> LocalExtensions
        {
            get { return PublicationCatalog.AllExtensions; }
        }

        /// <summary> Examine si l'application courante doit être mise à jour </summary>
        /// <param name="refArchive">Archive de l'application serveur avec laquelle on va comparer. Cette archive à généralement le suffixe
        /// _Update.zip</param>
        /// <returns>Retourne l'UpdateCheckerAction</returns>
        public UpdateCheckerAction Check(FileInfo refArchive)
        {
            ActionFromLastCheck = null;

            if (refArchive == null)
            {
                throw new ArgumentNullException("refArchive");
            }

            refArchive.Refresh();
            if (!refArchive.Exists)
            {
                throw new InvalidOperationException(CB_Update.UpdateChecker_Check_RefFileNotExists.ToFormatInvariant(refArchive.FullName));
            }

            if (string.IsNullOrEmpty(NomProgramme))
            {
                throw new InvalidOperationException(CB_Update.UpdateChecker_Check_UndefiniedProgram);
            }

            SourceDirectory.Refresh();
            if (!SourceDirectory.Exists)
            {
                throw new InvalidOperationException(CB_Update.UpdateChecker_Check_SourceDirNotExists.ToFormatInvariant(SourceDirectory));
            }

            MessageLogger.Logger(LogMode.LogPartTitle, CB_Update.UpdateChecker_Check_Titel_LogMessage);

            MessageLogger.Logger(LogMode.NewLineWithHour, CB_Update.UpdateChecker_Check_LoadConfigMajProg_LogMessage);
            File.Copy(Path.Combine(SourceDirectory.FullName, UpdateProgramName), Path.Combine(LocalBaseDirectory.FullName, UpdateProgramName), true);
            // on copie l'exécutable qui va charger le fichier de config
            var referencialApp = new Publication(NomProgramme);
            referencialApp.LoadZipFile(refArchive);
            MessageLogger.Logger(LogMode.ResultLine, CB_Update.UpdateChecker_Check_Ok);

            MessageLogger.Logger(LogMode.NewLineWithHour, CB_Update.UpdateChecker_Check_LoadConfig_LogMessage);
            var localApp = new Publication(NomProgramme, LocalBaseDirectory, LocalExtensions);
            MessageLogger.Logger(LogMode.ResultLine, CB_Update.UpdateChecker_Check_Ok);

            MessageLogger.Logger(LogMode.NewLineWithHour, CB_Update.UpdateChecker_Check_CompareConfig_LogMessage);
            var result = Publication.Compare(localApp, referencialApp, IgnorePathOrExt, UpdateProgramName, UpdateConfigFileName);

            ActionFromLastCheck = result;

            if (result.MajNeeded)
            {
                //Enregistrer le fichier dans le repertoire courant
                MessageLogger.Logger(LogMode.ResultLine, CB_Update.UpdateChecker_Check_UpdateNeeded_LogMessage);

                var cmdLineBuilder = new StringBuilder();
                if (IsUnitTesting)
                {
                    cmdLineBuilder.AppendFormat(CultureInfo.InvariantCulture, " /A:{0}.exe", NomProgramme.Replace(' ', '¤'));
                }
                else
                {
                    cmdLineBuilder.AppendFormat(CultureInfo.InvariantCulture, " /A:{0}", Path.GetFileName(Assembly.GetEntryAssembly().Location).Replace(' ', '¤'));
                }
                cmdLineBuilder.AppendFormat(CultureInfo.InvariantCulture, " /D:{0}", (SourceDirectory.FullName + Path.DirectorySeparatorChar).Replace(' ', '¤'));

                if (result.FichiersACharger.Count > 0)
                {
                    cmdLineBuilder.AppendFormat(CultureInfo.InvariantCulture, " /M:{0}", result.FichiersAChargerText.Replace(' ', '¤'));
                }

                if (result.FichiersASupprimer.Count > 0)
                {
                    cmdLineBuilder.AppendFormat(CultureInfo.InvariantCulture, " /S:{0}", result.FichiersASupprimerText.Replace(' ', '¤'));
                }

                var fic = new FileInfo(Path.Combine(LocalBaseDirectory.FullName, UpdateConfigFileName));
                fic.Refresh();

                if (fic.Exists)
                {
                    fic.Delete();
                }

                using (var sw = new StreamWriter(fic.FullName))
                {
                    sw.Write(cmdLineBuilder.ToString().Trim());
                    sw.Flush();
                }

                if (_splashForm != null)
                {
                    _splashForm.Dispose();
                    _splashForm = null;
                }

                if (ForceToUpdate)
                {
                    UserMessage.MessageWarning(CB_Update.UpdateChecker_Check_UpdateNeeded_MessageTitel, CB_Update.UpdateChecker_Check_UpdateNeeded_Forced_Message);
                }
                else if (UserMessage.MessageQuestion(MessageQuestionType.YesNo, CB_Update.UpdateChecker_Check_UpdateNeeded_MessageTitel, CB_Update.UpdateChecker_Check_UpdateNeeded_Optionnal_Message) == UserMessageResponse.No)
                {
                    return UpdateCheckerAction.NoAction;
                }

                if (RunUpdateProg)
                {
                    Process.Start(UpdateProgramName);
                }

                return UpdateCheckerAction.ExitMainApp;
            }
            else
            {
                MessageLogger.Logger(LogMode.ResultLine, CB_Update.UpdateChecker_Check_UpdateSuccess_LogMessage);
            }

            return UpdateCheckerAction.NoAction;
        }
    }
}
