using System;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Classe pour l'affichage des éléments dans une checkedlist
	/// </summary>
	public sealed class UserCheckElement
	{
		/// <summary>
		/// Constructeur
		/// </summary>
		/// <param name="id">Id de l'élément</param>
		/// <param name="sLibelle">Libéllé de l'élément</param>
		public UserCheckElement(Guid id, string sLibelle)
		{
			Id = id;
			Libelle = sLibelle;
			// Elements built without an explicit state start out checked.
			Checked = true;
		}

		/// <summary>
		/// Constructeur
		/// </summary>
		/// <param name="id">Id de l'élément</param>
		/// <param name="sLibelle">Libéllé de l'élément</param>
		/// <param name="bChecked">Indique si l'élément est checked ou non</param>
		public UserCheckElement(Guid id, string sLibelle, bool bChecked)
		{
			Id = id;
			Libelle = sLibelle;
			Checked = bChecked;
		}

		/// <summary>
		/// Id de l'élément
		/// </summary>
		public Guid Id { get; private set; }

		/// <summary>
		/// Libéllé de l'élément
		/// </summary>
		public string Libelle { get; set; }

		/// <summary>
		/// Indique si l'élément est checked ou non
		/// </summary>
		public bool Checked { get; set; }

		/// <summary>
		/// Gets or sets the index in list.
		/// </summary>
		/// <value>
		/// The index in list.
		/// </value>
		public int IndexInList { get; set; }
	}
}
