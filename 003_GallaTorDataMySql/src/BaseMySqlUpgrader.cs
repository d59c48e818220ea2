/*
 * Provides the MySQL base for database upgraders, tying the worker to MySqlWorker and updates to
 * BaseMySqlUpdater, and turns off SQL checking: the module check reports false and no check
 * commands are filled.
 */
namespace GallaTor.Data.MySql
{
    /// <summary>
    /// Classe de base pour tous les updaters de bases de données
    /// </summary>
    public abstract class BaseMySqlUpgrader<TWorker, TUpdater> : BaseDatabaseUpgrader<TWorker, TUpdater>
        where TWorker : MySqlWorker
        where TUpdater : BaseMySqlUpdater
    {
        protected BaseMySqlUpgrader(string dbUid, TWorker db, IDatabaseChecker dbChecker, int defaultTimeOut, DBVersionDictionary dbDic)
            : base(dbUid, db, dbChecker, defaultTimeOut, dbDic)
        { }

        //////////////////////
        ////  SQL VALIDATION

        #region SQL VALIDATION

        public override bool InternalSupportsModuleCheck()
        {
            // MySQL reports module checking as unsupported.
            return false;
        }

        /// <summary>
        /// Adds no check commands, in line with the false above.
        /// </summary>
        protected override void FillSqlCheckCommands()
        {
            // not supported
        }

        protected virtual bool FilterSqlCheckCommands(SqlCheckCommand elt)
        {
            // Keeps every non-null command.
            return elt != null;
        }

        #endregion

    }
}
