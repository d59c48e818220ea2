/*
 * Writes a plain-text log for the running program and archives older logs, getting files, clock,
 * machine and program details from factory methods that a subclass supplies. The first write while
 * LogFileName is empty calls InitNewLogFile. That method resolves the directories once, archives
 * if asked, names the file after the program and writes a start banner. Each later write opens a
 * stream in append mode, lays out the message by LogMode, flushes and closes it. Archiver empties
 * LogFileName so the next write starts a fresh file, and it switches auto-archiving on for every
 * later start.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using GallaTor.Extensions;
using GallaTor.Wrappers;
using GallaTor.Config;

namespace GallaTor.Common
{
    /// <summary>
    /// Chooses the layout used by Logger; a value outside these members reaches the default branch
    /// and throws InvalidOperationException.
    /// </summary>
    public enum LogMode
    {
        NewLineNoFormatting,
        NewLineWithHour,
        NewLineNoHour,
        /// <summary>
        /// Unlike the other modes, this one writes no line break first, so the text continues the
        /// line already in the file.
        /// </summary>
        CurrrentLine,
        LogPartTitle,
        ResultLine,
        EventLine,
        BigLogTitle
    }

    public abstract class BaseLogWriter
    {
        /// <summary>
        /// Subfolder of the log directory that receives moved logs and is purged of old files by
        /// Archiver.
        /// </summary>
        private const string ARCHIVE_DIR_NAME = "LogArchives";
        /// <summary>
        /// Passed to Encoding.GetEncoding on every write, so every append to the file uses the same
        /// encoding.
        /// </summary>
        private const int TXT_FRENCH_CODEPAGE = 28591;
        /// <summary>
        /// Cached by InitVariables on its first run; InitNewLogFile reads the program name,
        /// location and architecture from it.
        /// </summary>
        private IProgramInfo _pInfo;
        private IMachineInfo _mInfo;
        /// <summary>
        /// When true, InitNewLogFile archives existing logs before starting the new file; Archiver
        /// sets it to true itself.
        /// </summary>
        private bool _autoArchiver;
        /// <summary>
        /// An empty value means no file has been started; Logger and LoggerEmptyLine then call
        /// InitNewLogFile.
        /// </summary>
        public string LogFileName { get; private set; } = string.Empty;

        /// <summary>
        /// A null result from RequestProgramInfo, RequestMachineInfo or RequestDateTime makes the
        /// caller throw NotImplementedException naming the concrete type.
        /// </summary>
        protected abstract IProgramInfo RequestProgramInfo();

        protected abstract IDateTime RequestDateTime();

        protected abstract IMachineInfo RequestMachineInfo();

        /// <summary>
        /// Requested again for every write; each returned writer is disposed at the end of its
        /// using block.
        /// </summary>
        protected abstract IStreamWriter RequestStreamWriter();

        protected abstract IDirectoryInfo RequestDirectoryInfo(string path);

        protected abstract IFileInfo RequestFileInfo(string fileName);

        /// <summary>
        /// Stays null until the first write or Archiver call, then keeps the program's location for
        /// the rest of the instance's life.
        /// </summary>
        public IDirectoryInfo CurrentLogDirectory { get; private set; }

        /// <summary>
        /// Archiver refreshes this object and creates the folder on disk only when it finds the
        /// folder missing.
        /// </summary>
        public IDirectoryInfo ArchiveLogDirectory { get; private set; }

        public BaseLogWriter(bool autoArchiver)
        {
            _autoArchiver = autoArchiver;
        }

        private void InitNewLogFile()
        {
            // The directories must exist as objects before Archiver scans them and before the file
            // name is built from the program location.
            InitVariables();

            // Moves any earlier log with the same name out of the folder, so this run's file
            // starts empty. Archiver also clears LogFileName, and the next step sets it again.
            if (_autoArchiver)
            {
                //Archive des precedentes logs
                Archiver();
            }

            // Must be set before the banner calls below. Logger runs InitNewLogFile whenever
            // LogFileName is empty, so logging first would recurse without end. Example: a program
            // named App gets <location>\App.log.
            this.LogFileName = Path.Combine(_pInfo.Location.FullName, _pInfo.Name + ".log");

            // The banner is a section title, which Logger uppercases, a heading, a 30-character
            // '=' rule, the machine property text plus a blank line, and a timestamped launch
            // line.
            Logger(LogMode.LogPartTitle, "DEMARRAGE DU PROGRAMME {0} (Architecture : {1})", _pInfo.Name, _pInfo.ArchitectureName);
            Logger(LogMode.NewLineNoHour, "CONFIGURATION DE LA MACHINE :");
            Logger(LogMode.NewLineNoHour, '=', 30);
            Logger(LogMode.NewLineNoHour, _mInfo.AllPropertiesMessage + Environment.NewLine);
            Logger(LogMode.NewLineWithHour, "Lancement du programme");
        }

        /// <summary>
        /// The null test on CurrentLogDirectory makes this run once per instance; later calls reuse
        /// the cached program and machine details.
        /// </summary>
        private void InitVariables()
        {
            if (this.CurrentLogDirectory == null)
            {
                _pInfo = this.RequestProgramInfo();
                _mInfo = this.RequestMachineInfo();

                if (_pInfo == null)
                {
                    throw new System.NotImplementedException(CB_Common.BaseLogWriter_InitNewLogFile_IProgramInfoMissing.ToFormatInvariant(this.GetType().Name));
                }

                if (_mInfo == null)
                {
                    throw new System.NotImplementedException(CB_Common.BaseLogWriter_InitNewLogFile_IMachineInfoMissing.ToFormatInvariant(this.GetType().Name));
                }

                this.CurrentLogDirectory = this.RequestDirectoryInfo(_pInfo.Location.FullName);
                this.ArchiveLogDirectory = this.RequestDirectoryInfo(Path.Combine(this.CurrentLogDirectory.FullName, ARCHIVE_DIR_NAME));
            }
        }

        /// <summary>
        /// Appends only a line break, starting the log file first if needed; unlike Logger it needs
        /// no date provider.
        /// </summary>
        public void LoggerEmptyLine()
        {
            if (string.IsNullOrEmpty(this.LogFileName))
            {
                this.InitNewLogFile();
            }

            using (IStreamWriter s = RequestStreamWriter())
            {
                s.Initialize(this.LogFileName, true, Encoding.GetEncoding(TXT_FRENCH_CODEPAGE));
                s.Write(Environment.NewLine);
                s.Flush();
            }
        }

        /// <summary>
        /// Formats the message with ToFormatInvariant and hands the result to the main overload. A
        /// null or empty format throws before any formatting.
        /// </summary>
        public void Logger(LogMode style, string logMessage, params object[] args)
        {
            if (string.IsNullOrEmpty(logMessage))
            {
                throw new System.ArgumentNullException("logMessage");
            }

            Logger(style, logMessage.ToFormatInvariant(args));
        }

        /// <summary>
        /// Builds a rule of repeated characters, for example '=' with 30 gives 30 equal signs. A
        /// count of 0 gives an empty string, which the main overload rejects.
        /// </summary>
        public void Logger(LogMode style, char c, int nbRepeat)
        {
            this.Logger(style, new string(c, nbRepeat));
        }

        /// <summary>
        /// Every overload ends here. The method starts the file if needed, checks the message,
        /// stamps the time, builds the text in a StringBuilder, uppercases title modes, then
        /// appends and flushes.
        /// </summary>
        public void Logger(LogMode style, string logMessage)
        {
            string STR_NEWLINE = Environment.NewLine;

            if (string.IsNullOrEmpty(this.LogFileName))
            {
                this.InitNewLogFile();
            }

            // This check runs after the file is started, so a first call with a blank or
            // whitespace-only message still writes the banner before it throws.
            if (string.IsNullOrWhiteSpace(logMessage))
            {
                throw new System.ArgumentNullException("logMessage");
            }

            var dProvider = this.RequestDateTime();
            if (dProvider == null)
            {
                throw new System.NotImplementedException(CB_Common.BaseLogWriter_Logger_IDateTimeMissing.ToFormatInvariant(this.GetType().Name));
            }

            // The fr-FR short date and long time patterns give dd/MM/yyyy HH:mm:ss, which
            // NewLineWithHour and EventLine use.
            DateTime dOp = dProvider.Now;
            var frenchCulture = System.Globalization.CultureInfo.GetCultureInfo("fr-FR");
            string sDateTime = dOp.ToString("d", frenchCulture) + " " + dOp.ToString("T", frenchCulture);

            using (IStreamWriter s = this.RequestStreamWriter())
            {
                // The true argument appends, so the file keeps everything written by earlier calls
                // on each reopen.
                s.Initialize(this.LogFileName, true, Encoding.GetEncoding(TXT_FRENCH_CODEPAGE));

                StringBuilder sb = new StringBuilder();
                // The continuation indent. Multi-line messages in the NewLineNoHour,
                // NewLineWithHour and CurrrentLine modes get these 20 spaces after every embedded
                // line break.
                string sIndentationTexte = new string(' ', 20);
                string sDividerLine = new string('-', 76);
                string sTitleLogLeftRight = new string('#', 1);
                string sTitleLogFullDivider = new string('#', 76);

                switch (style)
                {
                    // Example: "A" + NewLine + "B" becomes a line break, 20 spaces, A, a line
                    // break, 20 spaces, B.
                    case LogMode.NewLineNoHour:
                        sb.AppendLine();
                        sb.Append(sIndentationTexte);
                        sb.Append(logMessage.Replace(STR_NEWLINE, STR_NEWLINE + sIndentationTexte));
                        break;

                    // Puts the indent and a "    > " marker before the message; embedded line
                    // breaks are not re-indented here.
                    case LogMode.ResultLine:
                        sb.AppendLine();
                        sb.Append(sIndentationTexte);
                        sb.Append("    > ");
                        sb.Append(logMessage);
                        break;

                    case LogMode.LogPartTitle:
                        // Blank separator lines are added only when the file already has content,
                        // so a fresh file opens directly on the 76-dash divider.
                        if (s.BaseStream.Length > 0)
                        {
                            sb.AppendLine();
                            sb.AppendLine();
                        }

                        sb.AppendLine(sDividerLine);
                        sb.AppendLine(" " + logMessage);
                        sb.AppendLine(sDividerLine);
                        break;

                    // Writes the timestamp and the message between >>>>>> and <<<<<< markers; the
                    // whole line is uppercased further down.
                    case LogMode.EventLine:
                        sb.AppendLine();
                        sb.Append(sDateTime + " >>>>>> " + logMessage + " <<<<<< ");
                        break;

                    // Produces two line breaks, a 76-'#' row, a lone '#', "# message", a lone '#'
                    // and a second 76-'#' row.
                    case LogMode.BigLogTitle:
                        sb.AppendLine();
                        sb.AppendLine();
                        sb.AppendLine(sTitleLogFullDivider);
                        sb.AppendLine(sTitleLogLeftRight);
                        sb.AppendLine('#' + " " + logMessage);
                        sb.AppendLine(sTitleLogLeftRight);
                        sb.AppendLine(sTitleLogFullDivider);
                        break;

                    case LogMode.NewLineWithHour:
                        sb.AppendLine();
                        sb.Append(sDateTime + " - " + logMessage.Replace(STR_NEWLINE, STR_NEWLINE + sIndentationTexte));
                        break;

                    case LogMode.CurrrentLine:
                        //Reste de la ligne
                        sb.Append(" " + logMessage.Replace(STR_NEWLINE, STR_NEWLINE + sIndentationTexte));
                        break;

                    // Writes the message after a line break exactly as given, with no indent and
                    // no timestamp.
                    case LogMode.NewLineNoFormatting:
                        sb.AppendLine();
                        sb.Append(logMessage);
                        break;

                    default:
                        throw new System.InvalidOperationException(CB_Common.BaseLogWriter_Logger_InvalidLogMode.ToFormatInvariant(style));
                }

                string finalText = sb.ToString();
                // Only these three title-like modes are uppercased, using the invariant culture.
                // The timestamp inside EventLine has no letters in this format, so it is
                // unchanged.
                if (style == LogMode.BigLogTitle || style == LogMode.EventLine || style == LogMode.LogPartTitle)
                {
                    finalText = finalText.ToUpper(System.Globalization.CultureInfo.InvariantCulture);
                }
                s.Write(finalText);
                s.Flush();
            }
        }

        /// <summary>
        /// Callable directly or through InitNewLogFile. It moves every *.log in the log directory
        /// into the archive folder under a timestamped name, then deletes archive files older than
        /// one month.
        /// </summary>
        public void Archiver()
        {
            this.InitVariables();

            //Déplace tous les fichiers de log dans le dossier d'archivage
            foreach (IFileInfo fileToArchive in this.CurrentLogDirectory.GetFiles("*.log"))
            {
                // Files whose name contains "SqlSpy" stay in place and are never renamed.
                if (!fileToArchive.Name.Contains("SqlSpy")) //On ne déplace pas les fichiers de log du SPY (qui sont unqieument à usage de DEBUG et LOCAL
                {
                    // The archive name comes from the file's last write time. Example: App.log
                    // becomes App_yyyyMMdd-HHmmss.log; if that name exists,
                    // App_yyyyMMdd-HHmmss(1).log, then (2), and so on.
                    DateTime _logCreationDate = fileToArchive.LastWriteTime;
                    string archivedFilePath = string.Empty;
                    // i = 0 tries the name without a suffix, then 1 to 100 add "(i)", stopping at
                    // the first name with no existing file.
                    for (int i = 0; i <= 100; i++)
                    {
                        if (i == 0)
                        {
                            archivedFilePath = Path.Combine(this.ArchiveLogDirectory.FullName,
                                                            "{0}_{1}-{2}.log".ToFormatInvariant(fileToArchive.Name.Replace(fileToArchive.Extension, ""), _logCreationDate.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture), _logCreationDate.ToString("HHmmss", System.Globalization.CultureInfo.InvariantCulture)));
                        }
                        else
                        {
                            archivedFilePath = Path.Combine(this.ArchiveLogDirectory.FullName,
                                                            "{0}_{1}-{2}({3}).log".ToFormatInvariant(fileToArchive.Name.Replace(fileToArchive.Extension, ""), _logCreationDate.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture), _logCreationDate.ToString("HHmmss", System.Globalization.CultureInfo.InvariantCulture), i));
                        }

                        IFileInfo dFile = this.RequestFileInfo(archivedFilePath);
                        if (!dFile.Exists)
                        {
                            break;
                        }
                    }

                    // Refresh makes Exists reflect the disk, including a folder created for an
                    // earlier file in this loop.
                    this.ArchiveLogDirectory.Refresh();
                    if (!this.ArchiveLogDirectory.Exists)
                    {
                        this.ArchiveLogDirectory.Create();
                    }
                    // Copies then deletes the source, which amounts to a move into the archive
                    // folder.
                    fileToArchive.CopyTo(archivedFilePath);
                    if (fileToArchive.Exists)
                    {
                        fileToArchive.Delete();
                    }
                }
            }

            // The clock is required here even when no file was moved, because the retention step
            // below needs the current time.
            var dProvider = this.RequestDateTime();
            if (dProvider == null)
            {
                throw new System.NotImplementedException(CB_Common.BaseLogWriter_Logger_IDateTimeMissing.ToFormatInvariant(this.GetType().Name));
            }
            DateTime dOp = dProvider.Now;

            this.ArchiveLogDirectory.Refresh();
            if (this.ArchiveLogDirectory.Exists)
            {
                // The cutoff is one calendar month before now, compared with each file's
                // CreationTime. It applies to every file in the archive folder, whatever its
                // extension.
                DateTime limitDate = dOp.AddMonths(-1);
                foreach (IFileInfo fileCanBeDeleted in this.ArchiveLogDirectory.GetFiles())
                {
                    if (fileCanBeDeleted.CreationTime < limitDate)
                    {
                        fileCanBeDeleted.Delete();
                    }
                }
            }

            // Clearing the name makes the next Logger call start a new file with a banner; the
            // flag makes every later start archive first.
            this.LogFileName = string.Empty;
            this._autoArchiver = true;
        }
    }
}
