/*
 * Lets the designer's smart-tag panel edit a set of AnneeSelector properties. Each getter reads
 * the component directly. Each setter goes through the component's PropertyDescriptor instead of
 * assigning, so the design host is told of the change, the same as an edit in the property grid.
 * GetSortedActionItems groups the entries under two headers. Each entry is tied to a property of
 * this list by its name string.
 */
using System.ComponentModel;
using System.ComponentModel.Design;

using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls.Design
{
	internal sealed class AnneeSelectorActionList : GenericDesignerActionList<AnneeSelector>
	{

		public AnneeSelectorActionList(AnneeSelector component) : base(component)
		{

		}
		
		#region "Public Actions"

#region "Apparence"

		public BackStyleType BackStyleType
		{
			get
			{
				return Component.BackStyleType;
			}
			set
			{
				// The indexer looks the property up by name, so the string must match the
				// component's property exactly; an unknown name returns null, and SetValue then
				// throws NullReferenceException.
				PropertyDescriptor propDesc = TypeDescriptor.GetProperties(Component)["BackStyleType"];
				propDesc.SetValue(Component, value);
			}
		}

		public bool ListeEnabled
		{
			get
			{
				return Component.ListeEnabled;
			}
			set
			{
				PropertyDescriptor propDesc = TypeDescriptor.GetProperties(Component)["ListeEnabled"];
				propDesc.SetValue(Component, value);
			}
		}

		public bool ShowLabel
		{
			get
			{
				return Component.ShowLabel;
			}
			set
			{
				PropertyDescriptor propDesc = TypeDescriptor.GetProperties(Component)["ShowLabel"];
				propDesc.SetValue(Component, value);
			}
		}

		public string Titre
		{
			get
			{
				return Component.Titre;
			}
			set
			{
				PropertyDescriptor propDesc = TypeDescriptor.GetProperties(Component)["Titre"];
				propDesc.SetValue(Component, value);
			}
		}

#endregion

#region "AnneeComportement"

	public System.ComponentModel.ListSortDirection AnneesSortDirection
	{
		get
		{
			return Component.AnneesSortDirection;
		}
		set
		{
			PropertyDescriptor propDesc = TypeDescriptor.GetProperties(Component)["AnneesSortDirection"];
			propDesc.SetValue(Component, value);
		}
	}
#endregion
#endregion


		/// <summary>
		/// Each DesignerActionPropertyItem names a public property of this action list, and its
		/// third argument must equal a header's category so it lands under that header. For
		/// example, "Gestion des données" is shown as a title but is matched through the category
		/// "AnneeComportement".
		/// </summary>
		public override DesignerActionItemCollection GetSortedActionItems()
		{
			DesignerActionItemCollection items = new DesignerActionItemCollection
	{
		new DesignerActionHeaderItem("Apparence", "Apparence"),
		new DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"),
		new DesignerActionPropertyItem("ListeEnabled", "ListeEnabled", "Apparence", "Définissez si le contrôle est activé lorqu'il contient plus d'une année"),
		new DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre affiché"),
		new DesignerActionPropertyItem("Titre", "Titre", "Apparence", "Définissez le titre du contrôle"),
		new DesignerActionHeaderItem("Gestion des données", "AnneeComportement"),
		new DesignerActionPropertyItem("AnneesSortDirection", "AnneesSortDirection", "AnneeComportement", "Définissez le mode de tri des années")
	};

			return items;
		}

	}

}
