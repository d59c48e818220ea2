using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Représentation d'une colonne
	/// Classe qui permet de définir les paramètres pour la création des colonnes dans le datagridview
	/// </summary>
	public sealed class DataFieldInfo
    {
		/// <summary>
		/// Crée une nouvelle instance de <see cref="DataFieldInfo" />.
		/// </summary>
		public DataFieldInfo(string sTitre, int iWidth, string sDataMember,
            bool bReadOnly, bool bFrozen, FieldSortMode eSortMode, FieldVisualType eFieldVisualType) :
            this(sTitre, iWidth, sDataMember, bReadOnly, bFrozen, eSortMode, FieldColorStyle.Defaut, eFieldVisualType)
        {
        }

		/// <summary>
		/// Crée une nouvelle instance de <see cref="DataFieldInfo" />.
		/// Constructeur utilisé pour un 'Field visual type' en combobox
		/// </summary>
		public DataFieldInfo(string sTitre, int iWidth, string sDataMember,
            bool bReadOnly, bool bFrozen, FieldSortMode eSortMode, object comboDataSource) :
            this(sTitre, iWidth, sDataMember, bReadOnly, bFrozen, eSortMode, FieldColorStyle.Defaut, comboDataSource)
        {
        }

		/// <summary>
		/// Crée une nouvelle instance de <see cref="DataFieldInfo"/>.
		/// </summary>
		public DataFieldInfo(string sTitre, int iWidth, string sDataMember,
            bool bReadOnly, bool bFrozen, FieldSortMode eSortMode, FieldColorStyle eColorStyle, FieldVisualType eFieldVisualType)
        {
            // Sets no ComboDataSource, so it stays null for every non-combo column.
            Titre = sTitre;
            Width = iWidth;
            DataMember = sDataMember;
            ReadOnly = bReadOnly;
            Frozen = bFrozen;
            SortMode = eSortMode;
            ColorStyle = eColorStyle;
            FieldVisualType = eFieldVisualType;
        }

		/// <summary>
		/// Crée une nouvelle instance de <see cref="DataFieldInfo"/>.
		/// Constructeur utilisé pour un 'Field visual type' en combobox
		/// </summary>
		public DataFieldInfo(string sTitre, int iWidth, string sDataMember,
            bool bReadOnly, bool bFrozen, FieldSortMode eSortMode, FieldColorStyle eColorStyle, object comboDataSource)
        {
            // FieldVisualType is forced to ComboBox whenever a data source is given, whatever its
            // value.
            Titre = sTitre;
            Width = iWidth;
            DataMember = sDataMember;
            ReadOnly = bReadOnly;
            Frozen = bFrozen;
            SortMode = eSortMode;
            SortMode = eSortMode;
            ColorStyle = eColorStyle;
            FieldVisualType = FieldVisualType.ComboBox;
            ComboDataSource = comboDataSource;
        }

		/// <summary>
		/// Titre de la colonne
		/// </summary>
		public string Titre { get; private set; }

		/// <summary>
		/// Propriété à afficher dans la colonne
		/// </summary>
		public string DataMember { get; private set; }

		/// <summary>
		/// Indique si la colonne peut être en édition
		/// </summary>
		public bool ReadOnly { get; private set; }

		/// <summary>
		/// Indique si la colonne est statique (Ne defile pas)
		/// </summary>
		public bool Frozen { get; private set; }

		/// <summary>
		/// Largeur de la colonne
		/// </summary>
		public int Width { get; private set; }

		/// <summary>
		/// Le mode de tri de la colonne
		/// </summary>
		public FieldSortMode SortMode { get; private set; }

		/// <summary>
		/// Gets the color style.
		/// </summary>
		/// <value>
		/// The color style.
		/// </value>
		public FieldColorStyle ColorStyle { get; private set; }

		/// <summary>
		/// Retourne le type de colonne que l'on désire pour l'affichage
		/// </summary>
		public FieldVisualType FieldVisualType { get; private set; }

		/// <summary>
		/// Gets the data source of the combobox
		/// </summary>
		public object ComboDataSource { get; private set; }
    }
}
