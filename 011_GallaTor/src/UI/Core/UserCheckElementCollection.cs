using System.Collections.ObjectModel;
using System;
using System.Linq;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Collection de données pour la checkedlist
	/// </summary>
	public sealed class UserCheckElementCollection : Collection<UserCheckElement>
	{
		/// <summary>
		/// Ajoute un élément à la collection
		/// </summary>
		/// <param name="id">Id de l'élément</param>
		/// <param name="sLibelle">Libéllé de l'élément</param>
		public void Add(Guid id, string sLibelle)
		{
			Add(new UserCheckElement(id, sLibelle));
		}

		/// <summary>
		/// Ajoute un élément à la collection
		/// </summary>
		/// <param name="id">Id de l'élément</param>
		/// <param name="sLibelle">Libéllé de l'élément</param>
		/// <param name="bChecked">Indique si l'élément est checked ou non</param>
		public void Add(Guid id, string sLibelle, bool bChecked)
		{
			Add(new UserCheckElement(id, sLibelle, bChecked));
		}

		/// <summary>
		/// Retourne l'Id de l'élément en fonction du libéllé
		/// </summary>
		/// <param name="sLibelle">Libéllé de l'élément</param>
		/// <returns>Retourne l'Id de l'élément</returns>
		public Guid GetId(string sLibelle)
		{
			// Libelle is compared with ordinal, case-sensitive equality. If several elements share
			// a label, the first one in list order wins.
			var ids = from elt in Items
					  where elt.Libelle == sLibelle
					  select elt.Id;
			if (!ids.Any())
			{
				// Guid.Empty means no element has that label.
				return Guid.Empty;
			}
			
			return ids.ElementAtOrDefault(0);
		}

		/// <summary>
		/// Retourne false ou true si l'élément est checked ou non
		/// </summary>
		/// <param name="id">Id de l'élément</param>
		/// <returns>Retourne false ou true si l'élément est checked</returns>
		public bool GetChecked(Guid id)
		{
			var checks = from elt in Items where elt.Id == id select elt.Checked;
			if (!checks.Any())
			{
				// An unknown id reads as unchecked, the same as an element that is unchecked.
				return false;
			}
			
			return checks.ElementAtOrDefault(0);
		}

		/// <summary>
		/// Ne check aucun élément
		/// </summary>
		public void CheckNone()
		{
			// Only the flag on each element changes. The collection itself is not modified, so
			// iterating while doing this is fine.
			foreach (UserCheckElement elt in Items)
			{
				elt.Checked = false;
			}
		}

		/// <summary>
		/// Check tous les éléments
		/// </summary>
		public void CheckAll()
		{
			foreach (UserCheckElement elt in Items)
			{
				elt.Checked = true;
			}
		}
	}
}
