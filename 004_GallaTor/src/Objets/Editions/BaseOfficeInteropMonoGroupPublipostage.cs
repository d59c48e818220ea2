/*
 * Specialises the base for exactly one document group, which must be non-null at construction.
 * HasReedition, CodeModele, ShowInList and Titre are all read from that group, and the group is
 * added to the groups collected during loading.
 */
using System;
using GallaTor.Objets.Core;

namespace GallaTor.Objets.Editions
{
	public abstract class BaseOfficeInteropMonoGroupPublipostage<TEntity> : BaseOfficeInteropPublipostage<TEntity> where TEntity : DataEntity
	{
		private readonly BaseGroupeDocument<TEntity> _uniqueGroup;

		protected BaseOfficeInteropMonoGroupPublipostage(BaseGroupeDocument<TEntity> uniqueGroup)
		{
			if (uniqueGroup == null)
			{
				throw new ArgumentNullException("uniqueGroup");
			}
			_uniqueGroup = uniqueGroup;
		}

		public override bool HasReedition => _uniqueGroup.HasReedition;

		public override int CodeModele => _uniqueGroup.CodeModele;

		public override bool ShowInList => _uniqueGroup.ShowInList;

		public override string Titre => _uniqueGroup.Titre;

		protected override void OnLoadingGroupeDocuments(LoadingGroupeDocumentsEventArgs<TEntity> e)
		{
			if (e == null)
			{
				throw new ArgumentNullException("e");
			}

			// The base handling runs first, so the unique group comes after any groups it adds.
			base.OnLoadingGroupeDocuments(e);
			e.Groupes.Add(_uniqueGroup);
		}
	}
}
