namespace GallaTor.Winforms.Krypton.Controls
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;

    /// <summary>
    /// Colonne Icône supportant les icônes du pattern "BasicIcons".
    /// </summary>
    public sealed class DataGridViewIconColumn : DataGridViewImageColumn
    {
        /// <summary>
        /// Passing true to the base constructor marks the column's values as icons rather than
        /// bitmaps.
        /// </summary>
        public DataGridViewIconColumn() : base(true)
        {
            // These defaults match the DefaultValue attribute (-1) and give every column the basic
            // icon set until DefineIconSet replaces it.
            DefaultIconIndex = -1;
            IconSet = new DataGridViewIconSet();
            CellTemplate = new DataGridViewIconCell();
        }

        #region Parties pour le pattern

        /// <summary>
        /// Récupérer le jeu d'icônes
        /// </summary>
        /// <returns></returns>
        internal UI.Core.BaseBitmapSet IconSet { get; private set; }

        #endregion Parties pour le pattern

        #region Propriétés

        /// <summary>
        /// Définition de l'index de l'icône par défaut.
        /// Si valeur invalide, rien ne sera affiché.
        /// </summary>
        [DefaultValue(-1)]
        public int DefaultIconIndex { get; set; }

        /// <summary>
        /// Définir un jeu d'icône personnalisé dans la colonne, sinon c'est le jeu par défaut qui est utilisé.
        /// </summary>
        /// <param name="jeu"></param>
        public void DefineIconSet(UI.Core.BaseBitmapSet jeu)
        {
            // A null set is refused, so a column built by this constructor always holds an icon
            // set.
            IconSet = jeu ?? throw new ArgumentNullException(nameof(jeu));
        }

        #endregion Propriétés

        #region Duplication spéciale pour les icônes

        public override object Clone()
        {
            // The icon set reference is shared between the original column and its clone, not
            // duplicated.
            DataGridViewIconColumn result = base.Clone() as DataGridViewIconColumn;
            result.DefaultIconIndex = DefaultIconIndex;
            result.IconSet = IconSet;
            return result;
        }

        #endregion Duplication spéciale pour les icônes
    }
}
