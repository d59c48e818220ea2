namespace GallaTor.Data.SqlServer
{
    using System;
    using System.Collections.Generic;
    using System.Data;

    using GallaTor.Core;
    using GallaTor.Extensions;
    using GallaTor.UI.Core;

    /// <summary>
    /// Main class to use for updating the database structure.
    /// </summary>
    /// <typeparam name="TWorker">Type of database worker class.</typeparam>
    /// <typeparam name="TUpdater">Type of updater class.</typeparam>
    public abstract class BaseSqlServerUpgrader<TWorker, TUpdater> : BaseDatabaseUpgrader<TWorker, TUpdater>
        where TWorker : SqlServerWorker
        where TUpdater : BaseSqlServerUpdater
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="BaseSqlServerUpgrader{TWorker, TUpdater}"/> class.
        /// </summary>
        /// <param name="dbUid">Database unique id. It is used to generate unique keys for data access.</param>
        /// <param name="db">Database worker object.</param>
        /// <param name="dbChecker">Database checker/initializer object.</param>
        /// <param name="defaultTimeOut">Default database operation time out, in seconds.</param>
        /// <param name="dbDic">Dictionary allowing to call updaters depending on the current database version (as an integer value).</param>
        protected BaseSqlServerUpgrader(string dbUid, TWorker db, IDatabaseChecker dbChecker, int defaultTimeOut, DBVersionDictionary dbDic)
            : base(dbUid, db, dbChecker, defaultTimeOut, dbDic)
        {
        }

        /// <summary>
        /// Checks whether this instance supports module check (to get list of modules which are not instance of a table).
        /// </summary>
        /// <returns>
        ///     <c>true</c> if this instance supports module check; otherwise, <c>false</c>.
        /// </returns>
        public override bool InternalSupportsModuleCheck()
        {
            // Always on for SQL Server, so FillSqlCheckCommands is always used to re-create
            // modules.
            return true;
        }

        /// <summary>
        /// Fill commands which will be used to check and return module codes (as in stored procedure, views, functions). If there are changes to make, returns command as "ApplyChanges".
        /// </summary>
        protected override void FillSqlCheckCommands()
        {
            // Returning here leaves the previous SqlCheckCommands untouched, because the Clear
            // below is never reached.
            if (DatabaseWorker == null)
            {
                return;
            }

            // Reads every module from sys.sql_modules together with its schema and type; tables
            // have no entry there, so only code modules are returned.
            DataTable modules = DatabaseWorker.GetDataTable(null, CommandType.Text, "SELECT DISTINCT s.name AS Object_Schema,                o.name AS Object_Name,                o.type_desc,                m.definition as Object_Definition FROM sys.sql_modules m INNER JOIN sys.objects o ON m.object_id=o.object_id INNER JOIN sys.schemas s ON s.schema_id=o.schema_id;");

            // A null result keeps the existing queue instead of emptying it.
            if (modules == null)
            {
                return;
            }

            SqlCheckCommands.Clear();
            foreach (DataRow elt in modules.Rows)
            {
                SqlCheckCommand cmd;
                // Builds the name as schema.name, e.g. "dbo.GetOrders"; the Contains checks below
                // need this exact form.
                string schemaName = elt["Object_Schema"].ToString().Trim() + "." + elt["Object_Name"].ToString().Trim();
                string tmpModule = elt["Object_Definition"].ToString().Trim();

                switch (elt["type_desc"].ToString().Trim())
                {
                    case "SQL_STORED_PROCEDURE":
                        // The definition must spell the name as "PROCEDURE dbo.X". Bracketed
                        // names, a missing schema or a different case fail the match and raise the
                        // warning instead.
                        if (tmpModule.Contains("PROCEDURE " + schemaName))
                        {
                            // Replace is case-sensitive and rewrites every occurrence, including
                            // any "CREATE PROCEDURE" text inside the body or comments.
                            cmd = new SqlCheckCommand(schemaName, SqlModuleType.ProcedureStockee, tmpModule.Replace("CREATE PROCEDURE", "ALTER PROCEDURE"));
                        }
                        else
                        {
                            cmd = null;
                            UserMessage.MessageWarning(CB_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Titel, CB_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(schemaName));
                        }

                        break;
                    case "VIEW":
                        if (tmpModule.Contains("VIEW " + schemaName))
                        {
                            // Schema-bound views are skipped without a warning, so they are never
                            // re-created here.
                            if (tmpModule.Contains("WITH SCHEMABINDING"))
                            {
                                cmd = null;
                            }
                            else
                            {
                                cmd = new SqlCheckCommand(schemaName, SqlModuleType.Vue, tmpModule.Replace("CREATE VIEW", "ALTER VIEW"));
                            }
                        }
                        else
                        {
                            cmd = null;
                            UserMessage.MessageWarning(CB_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Titel, CB_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(schemaName));
                        }

                        break;
                    // Only scalar functions are handled; table-valued functions and triggers fall
                    // to the default case and are silently ignored.
                    case "SQL_SCALAR_FUNCTION":
                        if (tmpModule.Contains("FUNCTION " + schemaName))
                        {
                            if (tmpModule.Contains("WITH SCHEMABINDING"))
                            {
                                cmd = null;
                            }
                            else
                            {
                                cmd = new SqlCheckCommand(schemaName, SqlModuleType.Fonction, tmpModule.Replace("CREATE FUNCTION", "ALTER FUNCTION"));
                            }
                        }
                        else
                        {
                            cmd = null;
                            UserMessage.MessageWarning(CB_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Titel, CB_Data_SqlServer.BaseSqlServerUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(schemaName));
                        }

                        break;
                    default:
                        cmd = null;
                        break;
                }

                // The filter sees null commands too; the default implementation removes them, and
                // overrides must handle null.
                if (FilterSqlCheckCommands(cmd))
                {
                    SqlCheckCommands.Enqueue(cmd);
                }
            }
        }

        /// <summary>
        /// Filter SQL check commands to alter SQL statements, views and functions.
        /// </summary>
        /// <param name="elt">Source SQL check command element.</param>
        /// <returns><c>true</c> if this instance can handle the element, otherwise <c>false</c>.</returns>
        protected virtual bool FilterSqlCheckCommands(SqlCheckCommand elt)
        {
            return elt != null;
        }
    }
}
