using GallaTor.Data;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Security;

namespace GallaTor.Objets.Core
{
	/// <summary>
	/// Classe d'une collection d'objets métier.
	/// </summary>
	[Serializable]
	public sealed class EntityCollection<TEntity> : BaseEntityCollection<TEntity> where TEntity : BaseEntity
	{
		/// <summary>
		/// Constructeur utilisé pour la sérialisation (système)
		/// </summary>
		private EntityCollection(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{ }

		[SecurityCritical]
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		#region Initialisation d'une collection vide

		/// <summary>
		/// Constructeur de la classe EntityCollection
		/// </summary>
		private EntityCollection()
		{ }

		/// <summary>
		/// Constructeur de la classe EntityCollection
		/// </summary>
		public static EntityCollection<TEntity> NewInstance()
		{
			// Returns an empty collection. The constructor is private, so NewInstance is the only
			// way to create one.
			return new EntityCollection<TEntity>();
		}
		#endregion

		#region Initialisation d'une collection à partir d'un object IEnumerable

		/// <summary>
		/// Constructeur de la classe EntityCollection
		/// </summary>
		public static EntityCollection<TEntity> NewInstance(IEnumerable<TEntity> queryResult)
		{
			var oCollection = new EntityCollection<TEntity>();
			// Loading goes through the base InitializeCollection. This class adds no checks of its
			// own.
			oCollection.InitializeCollection(queryResult);
			return oCollection;
		}
		#endregion
	}
}
