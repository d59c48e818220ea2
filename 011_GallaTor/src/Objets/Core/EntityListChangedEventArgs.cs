/*
 * Extends the standard ListChanged arguments with one read-only flag taken from the changed
 * element. Each constructor mirrors one base constructor and adds only that flag. The collection's
 * data-state handler builds these arguments with ItemChanged, the element's index and its
 * IsProcessingDataMajSync value.
 */
using System.ComponentModel;

namespace GallaTor.Objets.Core
{
	/// <summary>
	/// Arguments de l'évènement ListChanged de IBindingList
	/// </summary>
	public sealed class EntityListChangedEventArgs : ListChangedEventArgs
	{
		/// <summary>
		/// The form used for an element's data-state change, with newIndex found from the element's
		/// ObjectId.
		/// </summary>
		public EntityListChangedEventArgs(ListChangedType listChangedType, int newIndex, bool elementIsProcessingDataMajSync)
			: base(listChangedType, newIndex)
		{
			ElementIsProcessingDataMajSync = elementIsProcessingDataMajSync;
		}

		public EntityListChangedEventArgs(ListChangedType listChangedType, int newIndex, int oldIndex, bool elementIsProcessingDataMajSync)
			: base(listChangedType, newIndex, oldIndex)
		{
			ElementIsProcessingDataMajSync = elementIsProcessingDataMajSync;
		}

		public EntityListChangedEventArgs(ListChangedType listChangedType, int newIndex, PropertyDescriptor propDesc, bool elementIsProcessingDataMajSync)
			: base(listChangedType, newIndex, propDesc)
		{
			ElementIsProcessingDataMajSync = elementIsProcessingDataMajSync;
		}

		public EntityListChangedEventArgs(ListChangedType listChangedType, PropertyDescriptor propDesc, bool elementIsProcessingDataMajSync)
			: base(listChangedType, propDesc)
		{
			ElementIsProcessingDataMajSync = elementIsProcessingDataMajSync;
		}

		/// <summary>
		/// Set only by the constructors, so every handler of one event reads the same value.
		/// </summary>
		public bool ElementIsProcessingDataMajSync
		{
			get;
			private set;
		}
	}
}
