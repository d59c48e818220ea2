/*
 * Turns the SQL modules stored in the connected database into a queue of commands that re-issue
 * each stored procedure, view and scalar function as an ALTER statement. FillSqlCheckCommands
 * reads schema, name, type and definition of every module, builds a SqlCheckCommand for each
 * recognised type, and adds it to the inherited SqlCheckCommands queue only when
 * FilterSqlCheckCommands accepts it. Subclasses can override that filter to narrow the queue.
 */
using System.Data;
using GallaTor.Extensions;
using GallaTor.UI.Core;

namespace GallaTor.Data.SqlServerAzure
{
	public abstract class BaseSqlServerAzureUpgrader<TWorker, TUpdater> : BaseDatabaseUpgrader<TWorker, TUpdater>
		where TWorker : SqlServerAzureWorker
		where TUpdater : BaseSqlServerAzureUpdater
	{
		#region Constructors

		protected BaseSqlServerAzureUpgrader(string dbUid, TWorker db, IDatabaseChecker dbChecker, int defaultTimeOut, DBVersionDictionary dbDic)
      : base(dbUid, db, dbChecker, defaultTimeOut, dbDic)
		{
		}

		#endregion


		public override bool InternalSupportsModuleCheck()
		{
			return true;
		}

		protected override void FillSqlCheckCommands()
		{
      if(DatabaseWorker == null)
      {
        return;
      }

      // DISTINCT over the joined catalog views yields one row per module, with its full source
      // text in Object_Definition.
      var dt = DatabaseWorker.GetDataTable(null, CommandType.Text, "SELECT DISTINCT s.name AS Object_Schema,                o.name AS Object_Name,                o.type_desc,                m.definition as Object_Definition FROM sys.sql_modules m INNER JOIN sys.objects o ON m.object_id=o.object_id INNER JOIN sys.schemas s ON s.schema_id=o.schema_id;");

      // Returning here, before the Clear below, leaves any previously filled queue unchanged when
      // no table comes back.
      if (dt is null)
      {
        return;
      }

			SqlCheckCommands.Clear();

      foreach(DataRow r in dt.Rows)
      {
        // For example, schema "dbo" and name "GetUser" give "dbo.GetUser", which the checks below
        // look for verbatim in the definition.
        string strObjectFullName = r["Object_Schema"].ToString().Trim() + "." + r["Object_Name"].ToString().Trim();
        string strObjectDefinition = r["Object_Definition"].ToString().Trim();
        SqlCheckCommand tmpSqlCmd;
        switch (r["type_desc"].ToString().Trim())
        {
          case "SQL_STORED_PROCEDURE":
            // The match is a plain substring test, so a definition written as "PROCEDURE
            // [dbo].[GetUser]" fails it and raises the warning instead of being queued.
            if (strObjectDefinition.Contains("PROCEDURE " + strObjectFullName))
              tmpSqlCmd = new SqlCheckCommand(strObjectFullName, SqlModuleType.ProcedureStockee, strObjectDefinition.Replace("CREATE PROCEDURE", "ALTER PROCEDURE"));
            else
            {
              tmpSqlCmd = null;
              UserMessage.MessageWarning(CB_Data_SqlServerAzure.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Titel, CB_Data_SqlServerAzure.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(strObjectFullName));
            }
            break;

          case "VIEW":
            if (strObjectDefinition.Contains("VIEW " + strObjectFullName))
            {
              // Schema-bound views are skipped without any warning.
              if (!strObjectDefinition.Contains("WITH SCHEMABINDING"))
              {
                tmpSqlCmd = new SqlCheckCommand(strObjectFullName, SqlModuleType.Vue, strObjectDefinition.Replace("CREATE VIEW", "ALTER VIEW"));
              }
              else
                tmpSqlCmd = null;
            }
            else
            {
              tmpSqlCmd = null;
              UserMessage.MessageWarning(CB_Data_SqlServerAzure.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Titel, CB_Data_SqlServerAzure.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(strObjectFullName));
            }
            break;

          case "SQL_SCALAR_FUNCTION":
            if (strObjectDefinition.Contains("FUNCTION " + strObjectFullName))
            {
              if (!strObjectDefinition.Contains("WITH SCHEMABINDING"))
              {
                tmpSqlCmd = new SqlCheckCommand(strObjectFullName, SqlModuleType.Fonction, strObjectDefinition.Replace("CREATE FUNCTION", "ALTER FUNCTION"));
              }
              else
                tmpSqlCmd = null;
            }
            else
            {
              tmpSqlCmd = null;
              UserMessage.MessageWarning(CB_Data_SqlServerAzure.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Titel, CB_Data_SqlServerAzure.BaseSqlServerAzureUpgrader_FillSqlCheckCommands_Warn_Message.ToFormatInvariant(strObjectFullName));
            }
            break;

          // Any other module type, such as a trigger, yields null and is dropped by the default
          // filter.
          default:
            tmpSqlCmd = null;
            break;
        }
        
        // The filter also receives the null commands, so an override must handle null.
        if (FilterSqlCheckCommands(tmpSqlCmd))
        {
          SqlCheckCommands.Enqueue(tmpSqlCmd);
        }
      }
		}

    /// <summary>
    /// By default every non-null command is kept.
    /// </summary>
    protected virtual bool FilterSqlCheckCommands(SqlCheckCommand elt)
    {
      return elt != null;
    }
	}
}
