using System.Collections.ObjectModel;
using System;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Collection de données pour initialiser les colonnes
	/// </summary>
	public sealed class DataFieldInfoCollection : Collection<DataFieldInfo>
	{
		/// <summary>
		/// Ajoute une colonne
		/// </summary>
		public void Add(string sTitre, int iWidth, string sDataMember, bool bReadOnly, bool bFrozen, FieldSortMode eSortMode,
			FieldVisualType eFieldVisualType)
		{
			// ComboBox columns must go through the overloads that take a data source, so that
			// ComboDataSource is never null for a combo column.
			if (eFieldVisualType == FieldVisualType.ComboBox)
			{
				throw new ArgumentException(CB_UI_Core.DataFieldInfoCollection_Add_ArgumentException);
			}

			Add(new DataFieldInfo(sTitre, iWidth, sDataMember, bReadOnly, bFrozen, eSortMode, eFieldVisualType));
		}

		/// <summary>
		/// Ajoute une colonne avec un 'Field Visual Type' en combobox
		/// </summary>
		public void Add(string sTitre, int iWidth, string sDataMember, bool bReadOnly, bool bFrozen, FieldSortMode eSortMode, object comboDataSource)
		{
			// The data source is stored as passed. A null value is not rejected here.
			Add(new DataFieldInfo(sTitre, iWidth, sDataMember, bReadOnly, bFrozen, eSortMode, comboDataSource));
		}

		/// <summary>
		/// Ajoute une colonne
		/// </summary>
		public void Add(string sTitre, int iWidth, string sDataMember, bool bReadOnly, bool bFrozen, FieldSortMode eSortMode, FieldColorStyle eColorStyle, FieldVisualType eFieldVisualType)
		{
			// Same rule as the shorter overload: a combo type without a data source is refused.
			if (eFieldVisualType == FieldVisualType.ComboBox)
			{
				throw new ArgumentException(CB_UI_Core.DataFieldInfoCollection_Add_ArgumentException);
			}

			Add(new DataFieldInfo(sTitre, iWidth, sDataMember, bReadOnly, bFrozen, eSortMode, eColorStyle, eFieldVisualType));
		}

		/// <summary>
		/// Ajoute une colonne avec un 'Field visual Type' en combobox
		/// </summary>
		public void Add(string sTitre, int iWidth, string sDataMember, bool bReadOnly, bool bFrozen, FieldSortMode eSortMode, FieldColorStyle eColorStyle, object comboDataSource)
		{
			Add(new DataFieldInfo(sTitre, iWidth, sDataMember, bReadOnly, bFrozen, eSortMode, eColorStyle, comboDataSource));
		}
	}
}
