namespace GallaTor.Winforms.Krypton.Controls
{
    using GallaTor.UI.Core;

    /// <summary>
    /// Jeu d'icônes de base à utiliser avec la colonne d'icônes
    /// </summary>
    public class DataGridViewIconSet : BaseBitmapSet
    {
        /// <summary>
        /// Each BasicIcons entry is paired with its small resource image. The integer value of a
        /// cell selects among them through GrabImage.
        /// </summary>
        public DataGridViewIconSet() : base(BitmapSetSize.Icon16)
        {
            AddIcon(BasicIcons.NoIcon, WelveLor_Controls.NoIcon);
            AddIcon(BasicIcons.Ok, WelveLor_Controls.OK);
            AddIcon(BasicIcons.RedCross, WelveLor_Controls.RedCross);
            AddIcon(BasicIcons.Warning, WelveLor_Controls.Warning);
        }
    }
}
