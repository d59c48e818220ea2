using GallaTor.Data;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Security;

namespace GallaTor.Objets.Core
{
	/// <summary>
	/// Classe définissant une collection d'objets.
	/// </summary>
	[Serializable]
	public sealed class DataEntityCollection<TEntity> : BaseDataEntityCollection<TEntity> where TEntity : DataEntity
	{

		/// <summary>
		/// Constructeur utilisé pour la sérialisation (système)
		/// </summary>
		private DataEntityCollection(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{ }

		[SecurityCritical]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		#region Initialisation d'une collection vide

		/// <summary>
		/// Constructeur de la classe DataEntityCollection
		/// </summary>
		private DataEntityCollection()
		{ }

		/// <summary>
		/// Constructeur de la classe DataEntityCollection
		/// </summary>
		public static DataEntityCollection<TEntity> NewInstance()
		{
			// Returns an empty collection. The constructors are private, so instances are created
			// only through NewInstance.
			return new DataEntityCollection<TEntity>();
		}
		#endregion

		#region Initialisation d'une collection à partir d'un object IEnumerable

		/// <summary>
		/// Constructeur de la classe DataEntityCollection
		/// </summary>
		public static DataEntityCollection<TEntity> NewInstance(IEnumerable<TEntity> queryResult)
		{
			var oCollection = new DataEntityCollection<TEntity>();
			// The base fill decides how the sequence is loaded. A null sequence is passed through
			// unchecked.
			oCollection.InitializeCollection(queryResult);
			return oCollection;
		}
		#endregion

		#region Initialisation d'une collection à partir d'une DataTable

		/// <summary>
		/// Constructeur de la classe DataEntityCollection
		/// </summary>
		public static DataEntityCollection<TEntity> NewInstance(DataTable dTable)
		{
			var oCollection = new DataEntityCollection<TEntity>();
			// The collection is filled from the table rows through the base initialisation.
			oCollection.InitializeCollection(dTable);
			return oCollection;
		}
		#endregion
	}
}
