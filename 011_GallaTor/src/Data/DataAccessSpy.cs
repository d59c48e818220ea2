using GallaTor.Config;
using GallaTor.Extensions;
using System;
using System.Data.Common;
using System.IO;
using System.Text;

namespace GallaTor.Data
{
	/// <summary>
	/// Classe permettant de tracer les accès à la base de données lors de l'exécution d'un programme .NET.
	/// </summary>
	public sealed class DataAccessSpy
	{
		/// <summary>
		/// The log file sits in the program's folder, found through ProgramInfo in CheckInit.
		/// </summary>
		private const string NOMFICHIER = "SqlSpy.log";

		private static FileInfo _fichier;
		private static TimeSpan _debExec = new TimeSpan();
		/// <summary>
		/// Guid.Empty means no tracing session is open; any other value is the token of the open
		/// session.
		/// </summary>
		private static Guid _spyGuid = Guid.Empty;

		/// <summary>
		/// Constructeur privé de cette classe qui ne doit pas pouvoir être instanciée.
		/// </summary>
		private DataAccessSpy()
		{
		}

		/// <summary>
		/// Obtient le booléen indiquant si <see cref="DataAccessSpy"/> est en cours d'utilisation.
		/// </summary>
		public static bool SpyActive
		{
			get
			{
				return (_spyGuid != Guid.Empty);
			}
		}

		/// <summary>
		/// Obtient le nombre de commandes SQL dans la session en cours.
		/// </summary>
		public static int NombreCommandesInCurrentSession { get; private set; }

		/// <summary>
		/// Obtient le nom complet du fichier de trace de cette instance.
		/// </summary>
		public static string FileName
		{
			get
			{
				// Throws if read before any call to CheckInit, since the file is only set there.
				return _fichier.FullName;
			}
		}

		/// <summary>
		/// Obtient le contenu du fichier log.
		/// </summary>
		public static string CurrentLogFileContent
		{
			get
			{
				if (SpyActive == false)
				{
					return string.Empty;
				}
				CheckInit();
				if (_fichier.Exists == false)
				{
					return string.Empty;
				}
				using (StreamReader sr = new StreamReader(_fichier.FullName, Encoding.UTF8))
				{
					return sr.ReadToEnd();
				}
			}
		}

		private static void CheckInit()
		{
			// The file path is resolved once and kept for the life of the process.
			if (_fichier != null)
			{
				return;
			}

			ProgramInfo infos = new ProgramInfo();
			_fichier = new FileInfo(Path.Combine(infos.Location.FullName, NOMFICHIER));
		}

		/// <summary>
		/// Effectue la traçage d'une commande SQL.
		/// </summary>
		/// <param name="command">Commande SQL.</param>
		internal static void LogSql(DbCommand command)
		{
			LogSql(command, false);
		}

		/// <summary>
		/// Effectue la traçage d'une commande SQL.
		/// </summary>
		/// <param name="command">Commande SQL.</param>
		/// <param name="bWithResult">
		/// Détermine la mise en forme du code :
		/// TRUE le résultat va suivre.
		/// FALSE une ligne est passée.
		/// </param>
		internal static void LogSql(DbCommand command, bool bWithResult)
		{
			// A null command or an inactive session writes nothing and is not counted.
			if ((command == null) | (SpyActive == false))
			{
				return;
			}
			CheckInit();

			using (StreamWriter sw = new StreamWriter(_fichier.FullName, true, Encoding.UTF8))
			{
				sw.WriteLine(DateTime.Now.TimeOfDay.ToString() + " => " + command.CommandText + "   -> [" + command.CommandType.ToString() + "]");

				if (command.Parameters.Count == 0)
				{
					sw.WriteLine("                 > [NO PARAMS]");
				}
				else
				{
					StringBuilder sb = new StringBuilder();

					foreach (DbParameter param in command.Parameters)
					{
						string strOut;
						// Null and DBNull both show as NULL, and an empty text shows as '' so it
						// can be told apart from them.
						if ((param.Value == System.DBNull.Value) | (param.Value == null))
						{
							strOut = "NULL";
						}
						else
						{
							if (string.IsNullOrEmpty(param.Value.ToString()))
							{
								strOut = "''";
							}
							else
							{
								strOut = param.Value.ToString();
							}
						}

						if (sb.Length == 0)
						{
							sb.Append(param.ParameterName + " = " + strOut);
						}
						else
						{
							sb.Append(", " + param.ParameterName + " = " + strOut);
						}
					}

					sw.WriteLine("                 > " + sb.ToString());
				}

				// Without a result to follow, a blank line closes the entry; with one,
				// LogResultSql writes the result and the blank line.
				if (bWithResult == false)
				{
					sw.WriteLine("");
				}
				NombreCommandesInCurrentSession += 1;
				sw.Flush();
			}
		}

		/// <summary>
		/// Effectue la traçage d'une commande SQL.
		/// </summary>
		/// <param name="res">Résultat retourné par la commande SQL.</param>
		internal static void LogResultSql(object res)
		{
			if (SpyActive == false)
			{
				return;
			}
			CheckInit();

			using (StreamWriter sw = new StreamWriter(_fichier.FullName, true, Encoding.UTF8))
			{
				if (res == null)
				{
					sw.WriteLine("                 > RESULT : [NULL]");
				}
				else
				{
					sw.WriteLine("                 > RESULT : " + res.ToString());
				}
				sw.WriteLine("");
				sw.Flush();
			}
		}

		/// <summary>
		/// Effectue la traçage d'un libellé dans le fichier de trace.
		/// </summary>
		/// <param name="message">Libellé à insérer dans le fichier.</param>
		/// <param name="args">Paramètres optionnels.</param>
		public static void LogMessage(string message, params object[] args)
		{
			if (string.IsNullOrEmpty(message) | (SpyActive == false))
			{
				return;
			}

			CheckInit();

			using (StreamWriter sw = new StreamWriter(_fichier.FullName, true, Encoding.UTF8))
			{
				sw.WriteLine("");
				sw.WriteLine(DateTime.Now.TimeOfDay.ToString() + " >>>>> " + StringExtensions.ToFormat(message, args) + " <<<<<");
				sw.WriteLine("");
				sw.Flush();
			}
		}

		/// <summary>
		/// Démarre le "spying" dans le fichier de log.
		/// </summary>
		/// <param name="sTitreLogPart">Titre de l'opération (<see cref="CB_Data.BeginLogging_ApplicationStarting"/> par exemple).</param>
		/// <param name="bClearLogBefore">
		/// Détermine si il faut effacer ou non le contenu du fichier de log
		/// (TRUE pour tout effacer, FALSE pour conserver le contenu existant).
		/// </param>
		/// <returns></returns>
		public static Guid BeginLogging(string sTitreLogPart, bool bClearLogBefore)
		{
			if (SpyActive)
			{
				// Only one session at a time: a second start returns Guid.Empty, and StopLogging
				// with that value never closes the open session.
				return Guid.Empty;
			}

			NombreCommandesInCurrentSession = 0;
			CheckInit();

			// Opening with append set to false truncates the file, so bClearLogBefore true starts
			// an empty log.
			using (StreamWriter sw = new StreamWriter(_fichier.FullName, !bClearLogBefore, Encoding.UTF8))
			{
				_debExec = DateTime.Now.TimeOfDay;
				sw.WriteLine("-----------------------------------------------------------------");
				sw.WriteLine(_debExec.ToString() + "            BEGIN OF SQL COMMANDS TRACKING");
				sw.WriteLine("                            " + sTitreLogPart);
				sw.WriteLine("-----------------------------------------------------------------");
				sw.WriteLine("");
				sw.WriteLine("");
				sw.Flush();
			}

			// The token is set after the header is written so commands are only logged once the
			// header is in place.
			_spyGuid = Guid.NewGuid();
			return _spyGuid;
		}

		/// <summary>
		/// Stoppe le suivi précédemment démarré par <see cref="BeginLogging(string, bool)"/>.
		/// </summary>
		/// <param name="uid">Uid de l'opération (permet le nettoyage dans le cas de suivis imbriqués).</param>
		public static void StopLogging(Guid uid)
		{
			if (SpyActive == false)
			{
				return;
			}

			// Only the token returned by BeginLogging can close the session, so a nested caller
			// cannot end an outer one.
			if (uid != _spyGuid)
			{
				return;
			}

			CheckInit();

			using (StreamWriter sw = new StreamWriter(_fichier.FullName, true, Encoding.UTF8))
			{
				sw.WriteLine("");
				sw.WriteLine("-----------------------------------------------------------------");
				sw.WriteLine(DateTime.Now.TimeOfDay.ToString() + "            END OF SQL COMMANDS TRACKING");
				sw.WriteLine("                            Nb of SQL commands logged : " + Int32Extensions.ToNumberInvariantString(NombreCommandesInCurrentSession));
				// Uses the time of day only, so a session that runs past midnight shows a negative
				// duration.
				sw.WriteLine("                            Tracking duration : " + (DateTime.Now.TimeOfDay - _debExec).ToString());
				sw.WriteLine("-----------------------------------------------------------------");
				sw.WriteLine("");
				sw.WriteLine("");
				sw.Flush();
			}

			_spyGuid = Guid.Empty;
		}
	}
}
