using GallaTor.Common;
using GallaTor.Extensions;
using GallaTor.UI.Core;
using System;
using System.Data;
using System.Text;

namespace GallaTor.Data
{
	/// <summary>
	/// Classe de base de la classe de mise à jour de la structure d'une base de données.
	/// </summary>
	/// <typeparam name="TWorker">Type de <see cref="DBWorker"/> pour l'accès à la base de données.</typeparam>
	/// <typeparam name="TUpdater">Classe de mise à jour de la structure de la base de données.</typeparam>
	public abstract class BaseDatabaseUpgrader<TWorker, TUpdater> : BaseUIModel, IDatabaseUpgrader
		where TWorker : DBWorker
		where TUpdater : BaseUpdater

	{
		/// <summary>
		/// Cached version; an unset value means it has not been read yet, so the next access
		/// reloads it from the worker.
		/// </summary>
		private DBVersion _dbVersion;

		private readonly int _defaultTimeOut;
		/// <summary>
		/// Counts finished SQL commands during one run so the progress bar can follow them; reset
		/// to zero before each run.
		/// </summary>
		private int _currentSqlCommandRank;
		/// <summary>
		/// Built lazily on first access through SqlCheckCommands; null means not built yet.
		/// </summary>
		private SqlCheckCommandsQueue _sqlCheckCommands;

		/// <summary>
		/// May be null, in which case no neighbour database requirement is ever checked and
		/// CanRunUpdate only depends on NeedUpdate.
		/// </summary>
		private readonly DBVersionDictionary _dbDic;

		/// <summary>
		/// Obtient le préfixe de libellé utique de cette instance.
		/// </summary>
		public abstract string Libelle { get; }

		/// <summary>
		/// Détermine si ce CheckModule est supporté.
		/// </summary>
		/// <returns></returns>
		public abstract bool InternalSupportsModuleCheck();

		/// <summary>
		/// Obtient un nouvelle instance de class dérivée de <see cref="BaseUpdater"/> pour effectuer la
		/// mise à jour de la structure de la base de données.
		/// </summary>
		/// <param name="databaseVersion">
		/// <see cref="DBVersion"/> utilisée pour déterminer la classe de mise à jour à utiliser.
		/// </param>
		/// <returns>Instance de <see cref="BaseUpdater"/>.</returns>
		protected abstract TUpdater LoadUpdater(DBVersion databaseVersion);

		/// <summary>
		/// Prépare les commandes SQL pour effectuer les "CheckModules".
		/// </summary>
		/// <remarks>
		/// Les objets dérivés doivent implémenter cette fonction pour ajouter les commandes SQL appropriées.
		/// </remarks>
		protected abstract void FillSqlCheckCommands();

		/// <summary>
		/// Constructeur de <see cref="BaseDatabaseUpgrader"/>.
		/// </summary>
		/// <param name="dbUid">Unique ID (GUID).</param>
		/// <param name="databaseWorker">DBWorker.</param>
		/// <param name="dbChecker">Classe dérivée de <see cref="IDatabaseChecker"/> permettant d'obtenir la version de la DLL.</param>
		/// <param name="defaultTimeOut">TimeOut par défaut de toutes les commandes SQL.</param>
		/// <param name="dbDic"><see cref="DBVersionDictionary"/> permettant de savoir si les dépendances sont respectées.</param>
		protected BaseDatabaseUpgrader(string dbUid, TWorker databaseWorker, IDatabaseChecker dbChecker, int defaultTimeOut, DBVersionDictionary dbDic)
		{
			// Only the library version is read from the checker, once, here; later changes to the
			// checker are not seen.
			if (dbChecker == null)
			{
				throw new ArgumentNullException("dbChecker");
			}
			if (databaseWorker == null)
			{
				throw new ArgumentNullException("databaseWorker");
			}
			DatabaseWorker = databaseWorker;
			DatabaseUniqueID = dbUid;
			_dbVersion = new DBVersion();
			CurrentLibraryVersion = dbChecker.CurrentLibraryVersion;
			_defaultTimeOut = defaultTimeOut;
			ModuleCheckOkText = string.Empty;
			ModuleCheckErrorText = string.Empty;
			_sqlCheckCommands = null;
			_dbDic = dbDic;
		}

		/// <summary>
		/// Unique ID (GUID) identifiant l'instance de la base de données.
		/// </summary>
		public string DatabaseUniqueID { get; private set; }

		/// <summary>
		/// Worker utilisé pour les traitements d'accès aux données liées à la mise à jour de la structure.
		/// </summary>
		protected TWorker DatabaseWorker { get; private set; }

		/// <summary>
		/// Obtient le numéro de version utilisée par la librairie.
		/// </summary>
		public int CurrentLibraryVersion { get; private set; }

		/// <summary>
		/// Obtient le libellé de <see cref="CurrentLibraryVersion"/>.
		/// </summary>
		public string LibelleCurrentLibraryVersion
		{
			get
			{
				return Int32Extensions.ToNumberInvariantString(CurrentLibraryVersion);
			}
		}

		/// <summary>
		/// Obtient la version de la base de données.
		/// </summary>
		public DBVersion CurrentDatabaseVersion
		{
			get
			{
				// Each access goes through the worker until a set version has been read once;
				// after that the cached value is returned.
				LoadCurrentDatabaseVersion();
				return _dbVersion;
			}
		}

		/// <summary>
		/// Obtient le libellé de <see cref="CurrentDatabaseVersion"/>.
		/// </summary>
		public string LibelleCurrentDatabaseVersion
		{
			get
			{
				// "ERR." is shown when the worker could not give a set version.
				if (CurrentDatabaseVersion.IsSet)
				{
					return CurrentDatabaseVersion.ToString();
				}
				else
				{
					return "ERR.";
				}
			}
		}

		/// <summary>
		/// Obtient le booléen indiquant si une mise à jour de la structure de la base de données
		/// est nécessaire.
		/// </summary>
		public bool NeedUpdate
		{
			get
			{
				// An unknown database version never asks for an update, so UpdateDatabase does
				// nothing in that case.
				if (CurrentDatabaseVersion.IsSet == false)
				{
					return false;
				}
				else
				{
					return (CurrentDatabaseVersion < CurrentLibraryVersion);
				}
			}
		}

		/// <summary>
		/// Obtient le libellé descriptif de l'état de la base de données.
		/// </summary>
		public string Action
		{
			get
			{
				if (NeedUpdate)
				{
					if (CanRunUpdate)
					{
						return CB_Data.BaseDatabaseUpgrader_Action_NeedsUpdate;
					}
					else
					{
						return CB_Data.BaseDatabaseUpgrader_Action_NeedsUpdateButRequirementsFail;
					}
				}
				else
				{
					// Reached when no update is needed: either the version is unknown, equal to
					// the library version, or newer than it.
					if (CurrentDatabaseVersion.IsSet == false)
					{
						return CB_Data.BaseDatabaseUpgrader_Action_DbVersionNotFound;
					}
					else if (CurrentDatabaseVersion == CurrentLibraryVersion)
					{
						return CB_Data.BaseDatabaseUpgrader_Action_DbIsUpToDate;
					}
					else if (CurrentDatabaseVersion > CurrentLibraryVersion)
					{
						return CB_Data.BaseDatabaseUpgrader_Action_DbNewerThanDll;
					}
					else
					{
						return CB_Data.BaseDatabaseUpgrader_Action_Unknown;
					}
				}
			}
		}

		/// <summary>
		/// Obtient la chaîne contenant les résultats réussis de "CheckModules".
		/// </summary>
		public string ModuleCheckOkText { get; private set; }

		/// <summary>
		/// Obtient la chaîne contenant les résultats échoués "CheckModules".
		/// </summary>
		public string ModuleCheckErrorText { get; private set; }

		/// <summary>
		/// Détermine si l'instance supporte la vérification des modules SQL.
		/// </summary>
		public bool SupportsModuleCheck
		{
			get
			{
				return InternalSupportsModuleCheck();
			}
		}

		/// <summary>
		/// Obtient une <see cref="SqlCheckCommandsQueue"/> contenant les commandes SQL nécessaires pour effectuer
		/// la vérification des modules.
		/// </summary>
		protected SqlCheckCommandsQueue SqlCheckCommands
		{
			get
			{
				// The queue is filled once; later reads return the same queue even if
				// FillSqlCheckCommands would now produce other commands.
				if (_sqlCheckCommands == null)
				{
					PrepareSqlCheckCommandsQueue();
				}
				return _sqlCheckCommands;
			}
		}

		/// <summary>
		/// Charge la version de la base de données.
		/// </summary>
		private void LoadCurrentDatabaseVersion()
		{
			if (_dbVersion.IsSet == false)
			{
				_dbVersion = DatabaseWorker.DatabaseVersion;
			}
		}

		/// <summary>
		/// Effectue la mise à jour de la structure de la base de données si nécessaire.
		/// </summary>
		/// <param name="bTestOnly">Détermine si la mise à jour doit être appliquée à la base de
		/// données (FALSE) ou seulement simulée (TRUE).</param>
		/// <returns>
		/// TRUE si la mise à jour de la base de données a été réalisée avec succès.
		/// FALSE dans tous les autres cas (échec ou *pas besoin* d'effectuer la mise à jour).
		/// </returns>
		public bool UpdateDatabase(bool bTestOnly)
		{
			// Returning false here means "nothing done", the same value as a failure, so callers
			// cannot tell the two apart from the result.
			if (NeedUpdate == false)
			{
				return false;
			}

			CursorSetHourglass();
			ModuleCheckOkText = string.Empty;
			ModuleCheckErrorText = string.Empty;

			StatusSetInfo(FormIcons.Sablier, CB_Data.BaseDatabaseUpgrader_UpdateDatabase_PreparingUpdate);

			bool bResult = MajDB(bTestOnly);
			if (bResult)
			{
				// After a real update the cached version is cleared so the next read fetches the
				// new version from the database; a test run keeps the old version.
				if (!bTestOnly)
				{
					_dbVersion = new DBVersion();
				}
				ResetAllStatusInfo();
				CursorSetDefaut();
				return true;
			}
			else
			{
				ResetAllStatusInfo();
				CursorSetDefaut();
				return false;
			}
		}

		/// <summary>
		/// Met à jour la structure de la base de données.
		/// </summary>
		/// <param name="bTestOnly">Détermine si la mise à jour doit être appliquée à la base de
		/// données (FALSE) ou seulement simulée (TRUE).</param>
		/// <returns>
		/// TRUE si la mise à jour de la base de données a été réalisée avec succès.
		/// FALSE dans tous les autres cas (échec ou *pas besoin* d'effectuer la mise à jour).
		/// </returns>
		private bool MajDB(bool bTestOnly)
		{
			// The updater is chosen from the version before the update; CanRunUpdate below loads
			// its own updater again.
			TUpdater oUp = LoadUpdater(CurrentDatabaseVersion);
			if (oUp == null)
			{
				UserMessage.MessageCritical(CB_Data.BaseDatabaseUpgrader_MajDB_UpdateFailed_Titel,
					CB_Data.BaseDatabaseUpgrader_MajDB_UpdateFailed_Message.ToFormatInvariant(CurrentDatabaseVersion.ToString(), DatabaseWorker.DatabaseName));
				return false;
			}

			if (CanRunUpdate == false)
			{
				UserMessage.MessageCritical(CB_Data.BaseDatabaseUpgrader_MajDB_UpdateFailed_Titel,
					CB_Data.BaseDatabaseUpgrader_MajDB_UpdateRefused_Message.ToFormatInvariant(CurrentDatabaseVersion.ToString(), DatabaseWorker.DatabaseName));
				return false;
			}

			StatusSetInfo(FormIcons.Processing, CB_Data.BaseDatabaseUpgrader_MajDB_UpdateRunning);
			// The progress bar range is the number of update commands, matching the
			// one-step-per-command count in OnEndExecQuery.
			ProgressBarInitialize(oUp.SqlCommands.Count);
			bool bResult = RunUpdate(oUp, bTestOnly);
			ProgressBarReset();
			return bResult;
		}

		/// <summary>
		/// Obtient le booléen déterminant si la mise à jour de la structure de la base de données peut s'exécuter.
		/// </summary>
		public bool CanRunUpdate
		{
			get
			{
				if (NeedUpdate == false)
				{
					return false;
				}

				// Without a dictionary of neighbour versions the dependency check is skipped and
				// the update is allowed.
				if (_dbDic == null)
				{
					return true;
				}

				TUpdater oUp = LoadUpdater(CurrentDatabaseVersion);
				if (oUp == null)
				{
					return false;
				}

				if (oUp.HasNeighborDbRequirements == false)
				{
					return true;
				}

				foreach (string s in oUp.NeighborDbRequirements.Keys)
				{
					// A neighbour that is missing from the dictionary is not checked and does not
					// block the update; only a known version lower than the minimum does.
					if (_dbDic.ContainsKey(s))
					{
						DBVersion oCurrentVersion = _dbDic[s];
						DBVersion oMinVersion = oUp.NeighborDbRequirements[s];
						if (oCurrentVersion < oMinVersion)
						{
							return false;
						}
					}
				}

				return true;
			}
		}

		/// <summary>
		/// Obtient la liste des bases de données de la même instance dont la version minimale doit
		/// être respectée pour exécuter la mise à jour de la structure de la base de données.
		/// </summary>
		public string LibelleNeighborDbRequirements
		{
			get
			{
				if (NeedUpdate == false)
				{
					return string.Empty;
				}

				if (_dbDic == null)
				{
					return string.Empty;
				}

				TUpdater oUp = LoadUpdater(CurrentDatabaseVersion);
				if (oUp == null)
				{
					return string.Empty;
				}

				if (oUp.HasNeighborDbRequirements == false)
				{
					return string.Empty;
				}

				StringBuilder sb = new StringBuilder();

				foreach (string s in oUp.NeighborDbRequirements.Keys)
				{
					if (sb.Length > 0)
					{
						sb.Append(" | ");
					}
					DBVersion oMinVersion = oUp.NeighborDbRequirements[s];
					// Example: a requirement of version 12 on a database named Shared gives
					// "[Shared]>=12", entries joined by " | ".
					sb.Append(string.Format("[{0}]>={1}", s, oMinVersion));
				}

				return sb.ToString();
			}
		}

		/// <summary>
		/// Applique la mise à jour sur la base de données.
		/// </summary>
		/// <param name="updater">Objet dérivé de <see cref="BaseUpdater"/>.</param>
		/// <param name="bTestOnly">Détermine si la mise à jour doit être appliquée à la base de
		/// données (FALSE) ou seulement simulée (TRUE).</param>
		/// <returns>
		/// TRUE si la mise à jour de la base de données a été réalisée avec succès.
		/// FALSE dans tous les autres cas (échec ou *pas besoin* d'effectuer la mise à jour).
		/// </returns>
		private bool RunUpdate(BaseUpdater updater, bool bTestOnly)
		{
			UserMessage.MessageInformation(CB_Data.Information,
				CB_Data.BaseDatabaseUpgrader_RunUpdate_DbUpdateInfo_Message.ToFormatInvariant(DatabaseWorker.DatabaseName, updater.OldVersion, updater.NewVersion));

			MessageLogger.Logger(LogMode.LogPartTitle,
				CB_Data.BaseDatabaseUpgrader_RunUpdate_DbUpdateInfo_LogMessage.ToFormatInvariant(
				updater.OldVersion, updater.NewVersion, DatabaseWorker.DatabaseName));

			SqlCommandsQueue oSql = updater.SqlCommands;
			if ((oSql == null) || (oSql.Count == 0))
			{
				UserMessage.MessageCritical(CB_Data.BaseDatabaseUpgrader_RunUpdate_DbUpdateFailed_Titel,
					CB_Data.BaseDatabaseUpgrader_RunUpdate_DbUpdateNoSql_Message.ToFormatInvariant(DatabaseWorker.DatabaseName));
				return false;
			}

			// The handler is attached only for the time of the run and detached after, so progress
			// events of other work do not move this bar.
			DatabaseWorker.DataProcessingEventOccured += HandleDataProcessingEvents;
			bool bResult;
			if (bTestOnly)
			{
				_currentSqlCommandRank = 0;
				// Both branches run the same commands in one transaction; the third argument
				// differs, true for the real update and false for the test run.
				bResult = DatabaseWorker.ExecuteCommandsInTransaction(true, _defaultTimeOut, false, updater.ExecuteCodeBeforeCommit, oSql.ToArray(), HandleDataProcessingEvents);

				if (bResult)
				{
					UserMessage.MessageInformation(CB_Data.BaseDatabaseUpgrader_RunUpdate_DbUpdateSuccess_Titel,
				CB_Data.BaseDatabaseUpgrader_RunUpdate_DbUpdateSuccess_Message.ToFormatInvariant(DatabaseWorker.DatabaseName, GetType().FullName));
				}
				else
				{
					UserMessage.MessageWarning(CB_Data.BaseDatabaseUpgrader_RunUpdate_DbUpdateFailed_Titel,
				CB_Data.BaseDatabaseUpgrader_RunUpdate_DbUpdateFailed_Message.ToFormatInvariant(DatabaseWorker.DatabaseName, GetType().FullName));
				}
			}
			else
			{
				_currentSqlCommandRank = 0;
				bResult = DatabaseWorker.ExecuteCommandsInTransaction(true, _defaultTimeOut, true, updater.ExecuteCodeBeforeCommit, oSql.ToArray(), HandleDataProcessingEvents);
			}

			DatabaseWorker.DataProcessingEventOccured -= HandleDataProcessingEvents;

			return bResult;
		}

		/// <summary>
		/// Exécute l'événement <see cref="UIEventType.EndExecQuery"/>.
		/// </summary>
		/// <param name="e">Objet contenant les données de l'événement.</param>
		protected override void OnEndExecQuery(EndExecQueryEventArgs e)
		{
			// Called once per finished query; the rank becomes the bar value, e.g. the 3rd of 10
			// commands sets the bar to 3.
			_currentSqlCommandRank++;
			ProgressBarSetValue(_currentSqlCommandRank);
		}

		/// <summary>
		/// Effectue les tests préalables à la mise en production.
		/// </summary>
		/// <returns>
		/// TRUE si tous les tests sont concluant.
		/// FALSE dans tous les autres cas.
		/// </returns>
		public bool CheckModules()
		{
			if (SupportsModuleCheck == false)
			{
				return false;
			}

			CursorSetHourglass();

			StatusSetInfo(FormIcons.Sablier, CB_Data.BaseDatabaseUpgrader_CheckModules_PreparingModuleTest);
			// Reading SqlCheckCommands here builds the queue if needed, before the tests run.
			ProgressBarInitialize(SqlCheckCommands.Count);

			StatusSetInfo(FormIcons.Processing, CB_Data.BaseDatabaseUpgrader_CheckModules_RunningModuleTests);
			if (RunCheckModules())
			{
				ResetAllStatusInfo();
				CursorSetDefaut();
				return true;
			}
			else
			{
				ResetAllStatusInfo();
				CursorSetDefaut();
				return false;
			}
		}

		/// <summary>
		/// Exécute les tests préalables à la mise en production.
		/// </summary>
		/// <returns>
		/// TRUE si tous les tests sont concluant.
		/// FALSE dans tous les autres cas.
		/// </returns>
		private bool RunCheckModules()
		{
			UserMessage.MessageInformation(CB_Data.Information,
				CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTestInfo_Message.ToFormatInvariant(DatabaseWorker.DatabaseName, CurrentDatabaseVersion));

			MessageLogger.Logger(LogMode.LogPartTitle,
				CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTest_LogMessage.ToFormatInvariant(CurrentDatabaseVersion, DatabaseWorker.DatabaseName));

			SqlCheckCommandsQueue oSql = SqlCheckCommands;
			if ((oSql == null) || (oSql.Count == 0))
			{
				UserMessage.MessageCritical(CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTestNoSql_Titel,
					CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTestNoSql_Message.ToFormatInvariant(DatabaseWorker.DatabaseName));
				return false;
			}

			DatabaseWorker.DataProcessingEventOccured += HandleDataProcessingEvents;

			_currentSqlCommandRank = 0;

			CheckResult cOk = new CheckResult();
			CheckResult cErr = new CheckResult();

			// Each module is run on its own command, not in a transaction, so one failure does not
			// stop the others.
			foreach (SqlCheckCommand p in oSql)
			{
				StatusSetInfo(FormIcons.Processing, CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTesting, true, p.ModuleName);
				MessageLogger.Logger(LogMode.NewLineWithHour, CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTesting, p.ModuleName);

				if (DatabaseWorker.ExecuteNonQuery(CommandType.Text, p.SqlCommand).Success)
				{
					// AddCount throws for a command with an undefined module type, which stops the
					// loop here.
					cOk.AddCount(p);
					MessageLogger.Logger(LogMode.ResultLine, CB_Data.Ok);
				}
				else
				{
					cErr.AddCount(p);
					MessageLogger.Logger(LogMode.ResultLine, CB_Data.Erreur);
				}
				// The texts are refreshed after every module so partial results are visible while
				// the checks go on.
				ModuleCheckOkText = cOk.ToString();
				ModuleCheckErrorText = cErr.ToString();
			}

			MessageLogger.Logger(LogMode.LogPartTitle,
				CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTestEnd_LogMessage.ToFormatInvariant(oSql.Count));

			if (cErr.Total == 0)
			{
				UserMessage.MessageInformation(CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTestSuccess_Titel,
				CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTestSuccess_Message.ToFormatInvariant(DatabaseWorker.DatabaseName));
			}
			else
			{
				UserMessage.MessageWarning(CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTestFailed_Titel,
				CB_Data.BaseDatabaseUpgrader_RunCheckModules_ModuleTestFailed_Message.ToFormatInvariant(DatabaseWorker.DatabaseName, cErr.Total));
			}

			DatabaseWorker.DataProcessingEventOccured -= HandleDataProcessingEvents;

			// The result is false when some modules failed; failures are also reported through
			// the warning and ModuleCheckErrorText.
			return (cErr.Total == 0);
		}

		/// <summary>
		/// Effectue le remplissage de la <see cref="SqlCheckCommandsQueue"/> à protéger avant tout accès.
		/// </summary>
		private void PrepareSqlCheckCommandsQueue()
		{
			_sqlCheckCommands = new SqlCheckCommandsQueue();
			try
			{
				FillSqlCheckCommands();
			}
			catch (InvalidOperationException ex)
			{
				UserMessage.MessageException(ex);
				_sqlCheckCommands = new SqlCheckCommandsQueue();
				return;
			}
		}

		/// <summary>
		/// Classe pour compter le nombre de modules de chaque type pour CheckModules.
		/// </summary>
		private sealed class CheckResult
		{
			/// <summary>
			/// Constructeur de <see cref="CheckResult"/>.
			/// </summary>
			public CheckResult()
			{
				NombreProcedures = 0;
				NombreVues = 0;
				NombreFonctions = 0;
			}

			/// <summary>
			/// Obtient le libellé de <see cref="CheckResult"/>.
			/// </summary>
			/// <returns>Chaîne décrivant l'objet.</returns>
			public override string ToString()
			{
				return CB_Data.CheckResult_ToString.ToFormatInvariant(NombreProcedures, NombreVues, NombreFonctions);
			}

			/// <summary>
			/// Obtient le nombre de procédures stockées.
			/// </summary>
			public int NombreProcedures { get; private set; }

			/// <summary>
			/// Obtient le nombre de vues.
			/// </summary>
			public int NombreVues { get; private set; }

			/// <summary>
			/// Obtient le nombre de fonctions personnalisées.
			/// </summary>
			public int NombreFonctions { get; private set; }

			/// <summary>
			/// Obtient le nombre total d'objets.
			/// </summary>
			public int Total
			{
				get
				{
					return (NombreProcedures + NombreVues + NombreFonctions);
				}
			}

			/// <summary>
			/// Ajoute un élément dans la catégorie appropriée.
			/// </summary>
			/// <param name="cd">Element à ajouter.</param>
			public void AddCount(SqlCheckCommand cd)
			{
				SqlModuleType enm = SqlModuleType.NonDefini;
				// A null command is treated as an undefined module type and so throws below.
				if (cd != null)
				{
					enm = cd.ModuleType;
				}

				switch (enm)
				{
					case SqlModuleType.ProcedureStockee:
						NombreProcedures += 1;
						break;
					case SqlModuleType.Vue:
						NombreVues += 1;
						break;
					case SqlModuleType.Fonction:
						NombreFonctions += 1;
						break;
					case SqlModuleType.NonDefini:
						throw new InvalidOperationException(CB_Data.CheckResult_AddCount_InvalidOperationException.ToFormatInvariant(Enum.GetName(typeof(SqlModuleType), enm)));
					default:
						throw new InvalidOperationException(CB_Data.CheckResult_AddCount_InvalidOperationException.ToFormatInvariant(Enum.GetName(typeof(SqlModuleType), enm)));
				}
			}
		}
	}
}
