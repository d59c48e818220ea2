using GallaTor.UI.Core;
using System;

namespace GallaTor.Data
{
	/// <summary>
	/// Classe de base abstraite des classes permettant de mettre à jour la structure d'un base de données.
	/// </summary>
	public abstract class BaseUpdater
	{
		/// <summary>
		/// Null until SqlCommands is first read; Enqueue needs it filled, so it is only usable from
		/// inside FillSqlCommands or AddVersionUpdateCommands.
		/// </summary>
		private SqlCommandsQueue _sqlCommands;

		/// <summary>
		/// Ajoute à <see cref="_sqlCommands"/> les commandes SQL pour mettre à jour la version de la base de données.
		/// </summary>
		/// <remarks>
		/// Cette fonction devra être implémentée dans les objets dérivés.
		/// </remarks>
		protected abstract void AddVersionUpdateCommands();

		/// <summary>
		/// Effectue le remplissage de <see cref="_sqlCommands"/> afin de mettre à niveau la base de données.
		/// </summary>
		/// <remarks>
		/// Cette fonction devra être implémentée afin de remplir <see cref="_sqlCommands"/> avec toutes les
		/// commandes SQL nécessaires pour mettre à niveau la base de données, sans oublier d'appeler explicitement
		/// <see cref="AddVersionUpdateCommands"/> en dernière instruction.
		/// </remarks>
		protected abstract void FillSqlCommands();

		/// <summary>
		/// Constructeur de <see cref="BaseUpdater"/>.
		/// </summary>
		/// <param name="dbChecker">Implémentation de <see cref="IDatabaseChecker"/> permettant d'obtenir un nom de DLL et sa version.</param>
		/// <param name="iOldVersion">Version de la base de données avant la mise à jour.</param>
		/// <param name="iNewVersion">Version de la base de données après la mise à jour.</param>
		protected BaseUpdater(IDatabaseChecker dbChecker, int iOldVersion, int iNewVersion)
		{
			if (dbChecker == null)
			{
				throw new ArgumentNullException("dbChecker");
			}
			// The checker is only tested for null and not kept.
			_sqlCommands = null;
			OldVersion = iOldVersion;
			NewVersion = iNewVersion;
		}

		/// <summary>
		/// Obtient la file des commandes SQL permettant de mettre à jour la base de données.
		/// </summary>
		public SqlCommandsQueue SqlCommands
		{
			get
			{
				if (_sqlCommands == null)
				{
					// Cette méthode une fois appelée fera en sorte que "_sqlCommands" ne soit jamais "null"
					PrepareSqlCommandsQueue();
				}
				return _sqlCommands;
			}
		}

		/// <summary>
		/// Obtient le numéro de l'ancienne version de la base de données.
		/// </summary>
		public int OldVersion { get; private set; }

		/// <summary>
		/// Obtient le numéro de la nouvelle version de la base de données.
		/// </summary>
		public int NewVersion { get; private set; }

		/// <summary>
		/// Effectue le remplissage de la <see cref="SqlCommandsQueue"/> à protéger avant tout accès, en
		/// appelant <see cref="FillSqlCommands"/> et <see cref="AddVersionUpdateCommands"/>.
		/// </summary>
		private void PrepareSqlCommandsQueue()
		{
			// The new queue must exist before FillSqlCommands runs, since Enqueue writes into it.
			_sqlCommands = new SqlCommandsQueue();
			try
			{
				FillSqlCommands();
			}
			catch (InvalidOperationException ex)
			{
				UserMessage.MessageException(ex);
				_sqlCommands = new SqlCommandsQueue();
				return;
			}
			// Added after the filling so the version change is always the last step of the update.
			AddVersionUpdateCommands();
		}

		/// <summary>
		/// Fonctions devant être exécutée avant le "Commit" dans le traitement de mise à jour de la structure de
		/// la base de données.
		/// </summary>
		/// <remarks>
		/// Cette fonction retourne TRUE lors du retour du worker car il n'y a pas d'implementation dans la classe de base.
		/// Elle devra être implémentée dans les objets dérivés si besoin.
		/// </remarks>
		/// <returns>
		/// TRUE pour autoriser le "Commit".
		/// FALSE pour interdire le "Commit".
		/// </returns>
		protected internal virtual bool ExecuteCodeBeforeCommit()
		{
			return true;
		}

		/// <summary>
		/// Ajoute un commande dans la file <see cref="_sqlCommands"/>.
		/// </summary>
		/// <param name="sql">Texte de la commande à exécuter.</param>
		protected void Enqueue(string sql)
		{
			// Throws if called before the queue is created by PrepareSqlCommandsQueue.
			_sqlCommands.Enqueue(new UpdateSqlCommand(sql));
		}

		/// <summary>
		/// Ajoute un condition pour la base de données "voisine".
		/// </summary>
		/// <param name="dbName">Nom de la base de données (sur la même instance).</param>
		/// <param name="minimumVersion">Version minimale de cette base de données.</param>
		protected void AddNeighborDbRequirement(string dbName, DBVersion minimumVersion)
		{
			if (NeighborDbRequirements == null)
			{
				// Created on first use, so a null dictionary means no requirement; adding the same
				// database name twice throws from the dictionary.
				NeighborDbRequirements = new DBVersionDictionary();
			}
			NeighborDbRequirements.Add(dbName, minimumVersion);
		}

		/// <summary>
		/// Dictionnaire contenant les versions minimales des bases de données "voisines" pour effectuer
		/// la mise à jour de la base de données afin d'éviter des dysfonctionnements.
		/// <para>La plupart du temps, c'est la base de données shared qui doit être mise à jour avant.</para>
		/// <para>Cet attribut ne doit pas apparaître dans la base de données SQL Server.</para>
		/// </summary>
		internal DBVersionDictionary NeighborDbRequirements { get; private set; }

		/// <summary>
		/// Détermine si <see cref="NeighborDbRequirements"/> a du contenu.
		/// </summary>
		internal bool HasNeighborDbRequirements
		{
			get
			{
				if (NeighborDbRequirements == null)
				{
					return false;
				}
				else
				{
					return (NeighborDbRequirements.Count > 0);
				}
			}
		}
	}
}
