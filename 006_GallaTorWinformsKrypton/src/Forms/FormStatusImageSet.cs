/*
 * Builds a bitmap set at the Icon32 size, keyed by FormIcons values, loading each entry from the
 * WelveLor_Forms resources when an instance is constructed.
 */
using GallaTor.UI.Core;

namespace GallaTor.Winforms.Krypton.Forms {
    public class FormStatusImageSet : BaseBitmapSet {
        public FormStatusImageSet() : base(BitmapSetSize.Icon32) {
            AddIcon(FormIcons.DangerJaune, WelveLor_Forms.DangerJaune);
            AddIcon(FormIcons.DangerRouge, WelveLor_Forms.DangerRouge);
            AddIcon(FormIcons.Sablier, WelveLor_Forms.Sablier);
            AddIcon(FormIcons.Loupe, WelveLor_Forms.Loupe);
            // Ok and Cancel go through AddImage because their resources are Bitmaps, while every
            // other entry is an Icon resource and goes through AddIcon.
            AddImage(FormIcons.Ok, WelveLor_Forms.Ok);
            AddImage(FormIcons.Cancel, WelveLor_Forms.Cancel);
            AddIcon(FormIcons.Imprime, WelveLor_Forms.Imprime);

            AddIcon(FormIcons.Processing, WelveLor_Forms.Processing);

            AddIcon(FormIcons.Ajout, WelveLor_Forms.Ajout);
            AddIcon(FormIcons.CroixRouge, WelveLor_Forms.CroixRouge);
            AddIcon(FormIcons.Disquette, WelveLor_Forms.Disquette);
            AddIcon(FormIcons.Cadenas, WelveLor_Forms.Cadenas);
            AddIcon(FormIcons.Information, WelveLor_Forms.Information);
            AddIcon(FormIcons.Import, WelveLor_Forms.Import);
            AddIcon(FormIcons.Ouvrir, WelveLor_Forms.Ouvrir);
        }
    }
}
