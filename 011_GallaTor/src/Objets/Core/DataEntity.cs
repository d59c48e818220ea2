using GallaTor.Data;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.UI.Core;
using System;
using System.ComponentModel;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Security;

namespace GallaTor.Objets.Core
{
	/// <summary>
	/// Classe de base des entités dont on charge les données à partir d'une requête de sélection.
	/// </summary>
	[Serializable]
	public abstract class DataEntity : BaseEntity, IDataEntity, IReloadableEntity
	{
		#region Membres privés
		/// <summary>
		/// These five fields are written and read back in the fast serialization in a fixed order.
		/// Changing the order breaks existing streams.
		/// </summary>
		private bool _estPersistant;
		private bool _isDataLoading;
		private bool _isDataReloading;
		private bool _isAllowedAffichage;
		private Guid _spyGuid;
		private object _databasePrimaryKeyValue;
		#endregion
		#region Membres protégés
		protected abstract DataRow ReloadDataRow { get; }
		#endregion

		#region Constructeur
		/// <summary>
		/// Constructeur utilisé pour la sérialisation (système)
		/// </summary>
		protected DataEntity(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{ }

		[SecurityCritical]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
		{
			if (writer == null) throw new ArgumentNullException(nameof(writer));
			base.InternalSerializeOwnedData(writer, context);
			writer.Write(_estPersistant);
			writer.WriteObject(_databasePrimaryKeyValue);
			writer.Write(_isDataLoading);
			writer.Write(_isDataReloading);
			writer.Write(_isAllowedAffichage);
		}

		protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
		{
			if (reader == null) throw new ArgumentNullException(nameof(reader));
			base.InternalDeserializeOwnedData(reader, context);
			_estPersistant = reader.ReadBoolean();
			_databasePrimaryKeyValue = reader.ReadObject();
			_isDataLoading = reader.ReadBoolean();
			_isDataReloading = reader.ReadBoolean();
			_isAllowedAffichage = reader.ReadBoolean();
		}

		#endregion
		#region Initialisation vide

		/// <summary>
		/// Constructeur obligatoire d'une classe dérivée de la classe DataEntity
		/// </summary>
		protected DataEntity()
		{
			// Only the empty constructor sets the display flag to true. Entities built from a row
			// keep false unless a subclass sets it.
			_isAllowedAffichage = true;
		}

		/// <summary>
		/// Constructeur obligatoire d'une classe dérivée de la classe DataEntity
		/// </summary>
		/// <param name="dRow">Le DataRow dont les données sont à utiliser pour remplir l'entité.</param>
		/// <param name="rowPosition">Position dans le jeu de résultats.</param>
		protected DataEntity(DataRow dRow, int rowPosition)
		{
			// Filling the entity from the row also marks it persistent.
			LoadData(dRow, rowPosition);
		}

		/// <summary>
		/// Constructeur obligatoire d'une classe dérivée de la classe DataEntity
		/// </summary>
		/// <param name="dRow">Le DataRow dont les données sont à utiliser pour remplir l'entité.</param>
		/// <param name="rowPosition">Position dans le jeu de résultats.</param>
		/// <param name="bNoDatastateChangeToPersistant">Permet d'éviter la mise à jour de l'état pour persistant.</param>
		protected DataEntity(DataRow dRow, int rowPosition, bool bNoDatastateChangeToPersistant)
		{
			LoadData(dRow, rowPosition, bNoDatastateChangeToPersistant);
		}

		#endregion

		#region Rechargement des données
		public event EventHandler DataReloading;
		protected virtual void OnDataReloading(EventArgs e)
		{
			OnPropertyChanging(nameof(IsDataReloading));
			_isDataReloading = true;
			OnPropertyChanged(nameof(IsDataReloading));
			DataReloading?.Invoke(this, e);
		}

		public event EventHandler DataReloaded;
		protected virtual void OnDataReloaded(EventArgs e)
		{
			OnPropertyChanging(nameof(IsDataReloading));
			_isDataReloading = false;
			OnPropertyChanged(nameof(IsDataReloading));
			DataReloaded?.Invoke(this, e);
		}

		protected void ThrowNoReloadSupportException()
		{
			throw new NotSupportedException(
				CB_Objets_Core.DataEntity_ReloadInvalidOperation.ToFormat(GetType().FullName));
		}

		/// <summary>
		/// Recharge les données sur l'objet à partir de l'objet DataRow fourni.
		/// </summary>
		public bool Reload()
		{
			// Only a persistent entity can be reloaded. Otherwise a warning is shown and false is
			// returned, and no reload event is raised.
			if (!ReloadCheck())
			{
				return false;
			}
			OnDataReloading(EventArgs.Empty);
			// A null row from ReloadDataRow still raises DataReloaded, so IsDataReloading is
			// reset. The method then returns false.
			DataRow dRow = ReloadDataRow;
			if (dRow != null)
			{
				// Position 1 is used because a reload reads a single row.
				LoadData(dRow, 1);
				OnDataReloaded(EventArgs.Empty);
				return true;
			}
			OnDataReloaded(EventArgs.Empty);
			return false;
		}

		public bool IsDataReloading
		{
			get
			{
				return _isDataReloading;
			}
		}
		#endregion
		#region Gestion des logs des commandes SQL
		/// <summary>
		/// Récupère une valeur indiquant si les commandes SQL sont surveillées (espionnées).
		/// </summary>
		public static bool LoggingSqlCommands
		{
			get
			{
				return DataAccessSpy.SpyActive;
			}
		}

		/// <summary>
		/// Commence le logging des commandes SQL pour cet objet.
		/// </summary>
		public void BeginLoggingSqlCommands(string sTitreLogPart, bool bClearLogBefore)
		{
			// The guid returned here is the one StopLoggingSqlCommands needs.
			_spyGuid = DataAccessSpy.BeginLogging(sTitreLogPart, bClearLogBefore);
		}

		/// <summary>
		/// Permet d'arrêter le logging des commandes SQL.
		/// </summary>
		public void StopLoggingSqlCommands()
		{
			DataAccessSpy.StopLogging(_spyGuid);
		}
		#endregion
		#region Clé primaire en base
		/// <summary>
		/// Récupère la valeur de la clé primaire en base si on travaille avec des ID en base.
		/// </summary>
		protected internal object DatabasePrimaryKeyValue
		{
			get
			{
				return _databasePrimaryKeyValue;
			}
		}

		protected void SetObjectDatabasePrimaryKeyValue(object id)
		{
			SetObjectDatabasePrimaryKeyValue(id, false);
		}

		/// <summary>
		/// Définit la valeur de la clé primaire en base si on travaille avec des ID en base.
		/// </summary>
		protected internal void SetObjectDatabasePrimaryKeyValue(object id, bool forceUpdate)
		{
			// The key may be set only while data is loading, unless the caller forces it. Any
			// other attempt throws.
			if (_isDataLoading || forceUpdate)
			{
				_databasePrimaryKeyValue = id;
			}
			else
			{
				throw new InvalidOperationException(
					CB_Objets_Core.DataEntity_SetObjectDatabasePrimaryKeyValue_InvalidOperationException.ToFormatInvariant(
						LibelleObjectTypeAndId));
			}
		}

		/// <summary>
		/// Indique si l'instance est persistante, 
		/// c'est-à-dire si les données sont chargées à partir d'un DataRow
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public bool EstPersistant
		{
			get
			{
				return _estPersistant;
			}
		}

		/// <summary>
		/// Permettre de forcer le paramètre EstPersistant de l'instance à true
		/// </summary>
		protected internal virtual void SetPersistentDataLoaded()
		{
			_estPersistant = true;
		}

		/// <summary>
		/// Permettre de forcer le paramètre EstPersistant de l'instance à false
		/// </summary>
		protected internal virtual void UnsetPersistentDataLoaded()
		{
			_estPersistant = false;
		}

		#endregion
		#region Chargement des données à partir d'un DataRow
		/// <summary>
		/// Indique si l'objet est en cours de chargement des données.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public bool IsDataLoading
		{
			get
			{
				return _isDataLoading;
			}
		}

		/// <summary>
		/// Événement déclenché après chargement des données sur l'entité.
		/// </summary>
		public event EventHandler DataLoaded;

		/// <summary>
		/// Événement déclenché avant chargement des données sur l'entité.
		/// </summary>
		public event EventHandler DataLoading;

		/// <summary>
		/// Gestion de l'évènement avant le chargement des données.
		/// </summary>
		protected virtual void OnDataLoading(EventArgs e)
		{
			OnPropertyChanging(nameof(IsDataLoading));
			_isDataLoading = true;
			OnPropertyChanged(nameof(IsDataLoading));
			DataLoading?.Invoke(this, e);
		}

		/// <summary>
		/// Gestion de l'évènement après le chargement des données.
		/// </summary>
		protected virtual void OnDataLoaded(EventArgs e)
		{
			OnPropertyChanging(nameof(IsDataLoading));
			_isDataLoading = false;
			OnPropertyChanged(nameof(IsDataLoading));
			DataLoaded?.Invoke(this, e);
		}

		/// <summary>
		/// Remplit les données de l'entité à partir d'un DataRow
		/// </summary>
		/// <param name="dRow">Le DataRow dont les données sont à utiliser pour remplir l'entité.</param>
		/// <param name="rowPosition">Position dans le jeu de résultats.</param>
		private void LoadData(DataRow dRow, int rowPosition)
		{
			LoadData(dRow, rowPosition, false);
		}

		/// <summary>
		/// Remplit les données de l'entité à partir d'un DataRow
		/// </summary>
		/// <param name="dRow">Le DataRow dont les données sont à utiliser pour remplir l'entité.</param>
		/// <param name="rowPosition">Position dans le jeu de résultats.</param>
		/// <param name="bNoDatastateChangeToPersistant">Indique si l'objet doit être passé en état persistant en fin de chargement.</param>
		private void LoadData(DataRow dRow, int rowPosition, bool bNoDatastateChangeToPersistant)
		{
			if (dRow == null)
			{
				throw new ArgumentNullException("dRow");
			}

			// IsDataLoading stays true throughout FillEntityFromDataRow, which is what allows
			// SetObjectDatabasePrimaryKeyValue there. If an exception is thrown, the flag stays
			// set.
			OnDataLoading(EventArgs.Empty);
			FillEntityFromDataRow(dRow, rowPosition);
			// With the flag set, the entity is loaded without becoming persistent, so ReloadCheck
			// will refuse to reload it.
			if (!bNoDatastateChangeToPersistant)
			{
				SetPersistentDataLoaded();
			}
			OnDataLoaded(EventArgs.Empty);
		}

		/// <summary>
		/// Remplit les propriétés de l'entité à partir d'un DataRow.
		/// </summary>
		/// <param name="dRow">Le DataRow dont les données sont à utiliser pour remplir l'entité.</param>
		/// <param name="rowPosition">Position dans le jeu de résultats.</param>
		protected abstract void FillEntityFromDataRow(DataRow dRow, int rowPosition);
		#endregion

		protected void ThrowNoDataLoadSupportException()
		{
			throw new NotSupportedException(
				CB_Objets_Core.DataEntity_DataLoadInvalidOperation.ToFormat(GetType().FullName));
		}


		#region Check avant les actions
		/// <summary>
		/// Vérifie si l'objet est rechargeable à partir des données de la base. L'objet doit être persistant et le méthode de rechargement implémentée.
		/// </summary>
		/// <returns>Vrai si les conditions de rechargement sont réunies.</returns>
		protected bool ReloadCheck()
		{
			return ReloadCheck(true);
		}

		protected virtual bool ReloadCheck(bool bShowWarning)
		{
			if (!_estPersistant)
			{
				if (bShowWarning)
				{
					UserMessage.MessageWarning(CB_Objets_Core.DataEntity_ReloadCheck_Warn_Titel,
						CB_Objets_Core.DataEntity_ReloadCheck_Warn_Message, GetType().FullName);
				}
				return false;
			}
			return true;
		}
		#endregion
		#region Gestion des propriétés de présentation
		/// <summary>
		/// Indique si l'objet est en lecture seule.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public virtual bool IsReadOnly
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// Indique si l'objet peut être affiché.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public virtual bool IsAllowedAffichage
		{
			get
			{
				return _isAllowedAffichage;
			}
		}

		protected virtual void SetIsAllowedAffichage(bool value)
		{
			OnPropertyChanging(nameof(IsAllowedAffichage));
			_isAllowedAffichage = value;
			OnPropertyChanged(nameof(IsAllowedAffichage));
		}
		#endregion
	}
}
