/*
 * Checks that a database can be reached and that its stored version matches the version this code
 * expects. CheckDatabase first probes the server with a raw TCP connection, then asks the worker
 * to open its own connection and read the database version, which it compares with
 * CurrentLibraryVersion. Before any message box is shown, the optional SplashForm is disposed.
 * Progress and outcome are written to MessageLogger. In debug mode a missing or mismatched version
 * only produces a warning and the check still returns true; otherwise any failure returns false.
 */
using System;
using System.Net.Sockets;

using GallaTor.Common;
using GallaTor.Extensions;
using GallaTor.UI.Core;

namespace GallaTor.Data
{
    /// <summary>
    /// Base class for database checkers: a subclass supplies a concrete worker and the version
    /// number it was built against.
    /// </summary>
    public abstract class BaseDatabaseChecker<TWorker> : IDatabaseChecker where TWorker : DBWorker
    {
        // attributes

        private readonly TWorker _databaseWorker;

        // constructors

        protected BaseDatabaseChecker(TWorker databaseWorker, int currentLibraryVersion)
        {
            // The worker is used on every path without further null checks, so it is rejected
            // here.
            if (databaseWorker == null) throw new ArgumentNullException(nameof(databaseWorker));

            _databaseWorker = databaseWorker;
            // Compared against the database's DBVersion: equal means success, anything else is a
            // mismatch.
            CurrentLibraryVersion = currentLibraryVersion;
        }

        // default implementations

        public DBWorker DatabaseWorker
        {
            // Exposes the typed worker through the non-generic DBWorker type.
            get { return _databaseWorker; }
        }

        public int CurrentLibraryVersion { get; private set; }

        /// <summary>
        /// Same as the four-argument overload with isDebugMode false, so any version mismatch
        /// fails.
        /// </summary>
        public bool CheckDatabase(string serverNameOrIp, int serverPort, int timeOut)
        {
            // The && short-circuit is expressed as an early return: if the server is unreachable,
            // the database connection is never attempted.
            if (!this.InternalCheckDatabaseServer(serverNameOrIp, serverPort, timeOut)) return false;
            return this.InternalCheckDatabase(false);
        }

        public bool CheckDatabase(string serverNameOrIp, int serverPort, int timeOut, bool isDebugMode)
        {
            if (!this.InternalCheckDatabaseServer(serverNameOrIp, serverPort, timeOut)) return false;
            return this.InternalCheckDatabase(isDebugMode);
        }

        /// <summary>
        /// Disposed before each error or warning message is shown. On the unset-version, non-debug
        /// path it is disposed twice, so the object assigned here must accept repeated Dispose
        /// calls.
        /// </summary>
        public IDisposable SplashForm
        {
            get;
            set;
        }

        private bool InternalCheckDatabaseServer(string serverNameOrIp, int serverPort, int timeOut)
        {
            // A null or empty server name counts as success because there is no server to probe.
            if (string.IsNullOrEmpty(serverNameOrIp)) return true; // unspecified server means that the database isn't on a DBMS
            // A port of 0 also skips the probe and returns true.
            if (serverPort == 0) return true; // unspecified port: nothing to check

            using (TcpClient tcpClient = new TcpClient())
            {
                // Wait(timeOut) returns false when the timeout expires, for example after 3000 ms
                // with no answer. Connection errors are rethrown by Wait and swallowed by the
                // catch. Both cases fall through to the error report below.
                try
                {
                    // Connect and wait for the connection (time out is in milliseconds)
                    if (tcpClient.ConnectAsync(serverNameOrIp, serverPort).Wait(timeOut)) return true; // success
                }
                catch { } // connection refused (usually)
                // The address is shown to the user in host:port form; for example " myserver "
                // with port 1433 gives "myserver:1433".
                string serverIP = string.Format("{0}:{1}", serverNameOrIp.Trim(), serverPort);
                if (this.SplashForm != null)
                    this.SplashForm.Dispose();
                UserMessage.MessageCritical(CB_Data.BaseDatabaseChecker_InternalCheckDatabaseServer_ServerConnectError_Titel, CB_Data.BaseDatabaseChecker_InternalCheckDatabaseServer_ServerConnectError_Message.ToFormatInvariant(serverIP));
                // The log names the database, while the message box names the server address.
                MessageLogger.Logger(LogMode.BigLogTitle, CB_Data.BaseDatabaseChecker_InternalCheckDatabaseServer_ServerConnectError_LogMessage.ToFormatInvariant(this._databaseWorker.DatabaseName));
                return false;
            }
        }

        /// <summary>
        /// Returns true only when the versions are equal, or when isDebugMode is set and the
        /// version is unset or different; every other branch ends at the shared failure log below.
        /// </summary>
        private bool InternalCheckDatabase(bool isDebugMode)
        {
            // If the worker cannot connect, the version is never read; the user sees a critical
            // message and the method falls through to return false.
            if (!_databaseWorker.CheckConnection())
            {
                if (this.SplashForm != null)
                    this.SplashForm.Dispose();
                UserMessage.MessageCritical(CB_Data.BaseDatabaseChecker_InternalCheckDatabaseServer_DbConnectError_Titel,
                                                     CB_Data.BaseDatabaseChecker_InternalCheckDatabaseServer_DbConnectError_Message.ToFormatInvariant(_databaseWorker.DatabaseName));
            }
            else
            {
                MessageLogger.Logger(LogMode.BigLogTitle, CB_Data.BaseDatabaseChecker_InternalCheckDatabaseServer_DbBeginTests_LogMessage.ToFormatInvariant(_databaseWorker.DatabaseName));

                DBVersion databaseVersion = _databaseWorker.DatabaseVersion;

                // "ERROR" is only the text logged and shown when no version could be read.
                string dbVersion = databaseVersion.IsSet ? databaseVersion.ToString() : "ERROR";

                MessageLogger.Logger(LogMode.NewLineWithHour, CB_Data.BaseDatabaseChecker_InternalCheckDatabase_CurrentVersion_LogMessage.ToFormatInvariant(CurrentLibraryVersion));
                MessageLogger.Logger(LogMode.NewLineWithHour, CB_Data.BaseDatabaseChecker_InternalCheckDatabase_SearchDbVersion_LogMessage.ToFormatInvariant(_databaseWorker.DatabaseName, dbVersion));

                // Unset version: the database could not report which schema version it holds.
                if (!databaseVersion.IsSet)
                {
                    if (this.SplashForm != null)
                        this.SplashForm.Dispose();
                    if (isDebugMode)
                    {
                        UserMessage.MessageWarning(CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnOldComponents_Titel,
                                                    (CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnVersionNotFound_Message
                                                    + CB_Data.BaseDatabaseChecker_InternalCheckDatabase_Warn_DebugSuffix_Message).ToFormatInvariant(_databaseWorker.DatabaseName, dbVersion, CurrentLibraryVersion));
                        MessageLogger.Logger(LogMode.BigLogTitle, CB_Data.BaseDatabaseChecker_InternalCheckDatabase_DbCheckFailed_LogMessage.ToFormatInvariant(_databaseWorker.DatabaseName));
                        // In debug mode the failure is logged but startup continues.
                        return true;
                    }
                    else
                    {
                        UserMessage.MessageCritical(CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnVersionNotFound_Titel,
                                                    CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnVersionNotFound_Message.ToFormatInvariant(_databaseWorker.DatabaseName));
                    }
                    // In release mode two critical messages are shown in turn, then the method
                    // falls through to return false.
                    if (this.SplashForm != null)
                        this.SplashForm.Dispose();
                    UserMessage.MessageCritical(CB_Data.Erreur, CB_Data.BaseDatabaseChecker_InternalCheckDatabase_UnableToVerifyDb_LogMessage.ToFormatInvariant(_databaseWorker.DatabaseName));
                }
                else
                {
                    // DBVersion is compared directly with the int. For example, database 5 against
                    // library 4 takes this branch, while 3 against 4 takes the next one.
                    if (databaseVersion > CurrentLibraryVersion)
                    {
                        if (this.SplashForm != null)
                            this.SplashForm.Dispose();
                        // The debug warning appends the debug suffix and continues; the release
                        // message appends the release suffix and falls through to return false.
                        if (isDebugMode)
                        {
                            UserMessage.MessageWarning(CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnOldComponents_Titel,
                                                        (CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnDbNewerThanComponents_Message
                                                        + CB_Data.BaseDatabaseChecker_InternalCheckDatabase_Warn_DebugSuffix_Message).ToFormatInvariant(_databaseWorker.DatabaseName, dbVersion, CurrentLibraryVersion));
                            MessageLogger.Logger(LogMode.BigLogTitle, CB_Data.BaseDatabaseChecker_InternalCheckDatabase_DbCheckFailed_LogMessage.ToFormatInvariant(_databaseWorker.DatabaseName));
                            return true;
                        }
                        else
                        {
                            UserMessage.MessageCritical(CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnOldComponents_Titel,
                                                       (CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnDbNewerThanComponents_Message
                                                       + CB_Data.BaseDatabaseChecker_InternalCheckDatabase_Warn_ReleaseSuffix_Message).ToFormatInvariant(_databaseWorker.DatabaseName, dbVersion, CurrentLibraryVersion));
                        }
                    }
                    else if (databaseVersion < CurrentLibraryVersion)
                    {
                        // The database is older than the code. The release message here has no
                        // suffix, unlike the newer-database case.
                        if (this.SplashForm != null)
                            this.SplashForm.Dispose();
                        if (isDebugMode)
                        {
                            UserMessage.MessageWarning(CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnOldComponents_Titel,
                                                        (CB_Data.BaseDatabaseChecker_InternalCheckDatabase_BaseDatabaseChecker_InternalCheckDatabase_WarnDbOlderThanComponents_Message
                                                        + CB_Data.BaseDatabaseChecker_InternalCheckDatabase_Warn_DebugSuffix_Message).ToFormatInvariant(_databaseWorker.DatabaseName, dbVersion, CurrentLibraryVersion));
                            MessageLogger.Logger(LogMode.BigLogTitle, CB_Data.BaseDatabaseChecker_InternalCheckDatabase_DbCheckFailed_LogMessage.ToFormatInvariant(_databaseWorker.DatabaseName));
                            return true;
                        }
                        else
                        {
                            UserMessage.MessageCritical(CB_Data.BaseDatabaseChecker_InternalCheckDatabase_WarnOldComponents_Titel,
                                                    CB_Data.BaseDatabaseChecker_InternalCheckDatabase_BaseDatabaseChecker_InternalCheckDatabase_WarnDbOlderThanComponents_Message.ToFormatInvariant(_databaseWorker.DatabaseName, dbVersion, CurrentLibraryVersion));
                        }
                    }
                    else
                    {
                        // Versions match: the only release-mode path that returns true.
                        MessageLogger.Logger(LogMode.BigLogTitle, CB_Data.BaseDatabaseChecker_InternalCheckDatabase_DbTestsSuccess_LogMessage.ToFormatInvariant(_databaseWorker.DatabaseName));
                        return true;
                    }
                }
            }
            // Shared exit for every branch that did not return: connection failure, unset version
            // in release, or a version mismatch in release.
            MessageLogger.Logger(LogMode.BigLogTitle, CB_Data.BaseDatabaseChecker_InternalCheckDatabase_DbTestsFailed_LogMessage.ToFormatInvariant(_databaseWorker.DatabaseName));
            return false;
        }
    }
}
