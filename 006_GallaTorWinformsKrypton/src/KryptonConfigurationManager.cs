/*
 * Keeps one process-wide Krypton configuration mode and applies it when it changes. Assigning Mode
 * compares the new value with the stored one and calls ChangeMode only when they differ.
 * ChangeMode stores the value and writes translated captions for the standard dialog buttons into
 * Krypton's global strings. It then sets the base font, form chrome, toolstrip styling and palette
 * mode for the chosen mode. All state lives in the static field, so the class is never
 * instantiated and the last assignment wins.
 */
using System.Windows.Forms;

using ComponentFactory.Krypton.Toolkit;

namespace GallaTor.Winforms.Krypton
{
    /// <summary>
    /// Use this class to configure Krypton. It has a property called Mode
    /// which takes one of the KryptonConfigurationMode values. Change Mode
    /// to change the Krypton configuration.
    /// </summary>
    public sealed class KryptonConfigurationManager {

        /// <summary>
        /// Last mode applied. It starts as the enum's zero value, so assigning that value before
        /// any other triggers no ChangeMode call and leaves Krypton's globals as they were.
        /// </summary>
        private static KryptonConfigurationMode _mode;

        /// <summary>
        /// Private constructor with no callers, since every member is static.
        /// </summary>
        private KryptonConfigurationManager() {}

        /// <summary>
        /// Gets or sets the Krypton configuration mode.
        /// </summary>
        public static KryptonConfigurationMode Mode {
            // Returns the mode stored by the last ChangeMode call, not a value read back from
            // Krypton.
            get { return _mode; }

            set {
                // Skips reapplying when the value is unchanged. For example, setting
                // Office2007Blue twice in a row runs ChangeMode only for the first assignment.
                if (value != _mode) {
                    ChangeMode(value);
                }
            }
        }

        /// <summary>
        /// Using the Krypton Manager allows us to set the global strings
        /// for this application. This is necessary since GallaTor
        /// (and related assemblies like GallaTor.Winforms and 
        /// GallaTor.Winforms.Krypton) is translated into another language.
        /// 
        /// The GlobalStrings control the little button box at the bottom
        /// right hand side of a form that allows us to click ok, cancel and so on.
        /// </summary>
        /// <param name="mode">The desired configuration mode.</param>
        private static void ChangeMode(KryptonConfigurationMode mode) {

            // The manager exists only for this call and is disposed at the end of the block, after
            // the captions and palette settings have been written through it.
            using (KryptonManager kManager = new KryptonManager()) {
                // Stored before anything is applied, so if a later assignment throws, Mode already
                // reports the new value and the setter skips a repeat assignment of it.
                _mode  = mode;

                // Captions are read through the WelveLor resources using its Culture.
                // When that is null, the current UI culture is used. Every mode, including the
                // default branch, gets the same translated captions.
                kManager.GlobalStrings.Abort  = WelveLor.KryptonConfigurationManager_ChangeMode_Abort;
                kManager.GlobalStrings.Cancel = WelveLor.KryptonConfigurationManager_ChangeMode_Cancel;
                kManager.GlobalStrings.Close  = WelveLor.KryptonConfigurationManager_ChangeMode_Close;
                kManager.GlobalStrings.Ignore = WelveLor.KryptonConfigurationManager_ChangeMode_Ignore;
                kManager.GlobalStrings.No     = WelveLor.KryptonConfigurationManager_ChangeMode_No;
                kManager.GlobalStrings.OK     = WelveLor.KryptonConfigurationManager_ChangeMode_Ok;
                kManager.GlobalStrings.Retry  = WelveLor.KryptonConfigurationManager_ChangeMode_Retry;
                kManager.GlobalStrings.Yes    = WelveLor.KryptonConfigurationManager_ChangeMode_Yes;

                // Each named case sets the base font to 8.25 point Microsoft Sans Serif on one of
                // the three Office 2007 palettes. It then turns on form chrome and toolstrip
                // styling, clears any custom global palette and selects a built-in palette mode.
                // Only the default branch falls back to Krypton's own defaults.
                switch(_mode) {
                    case KryptonConfigurationMode.ProfessionalSystem:
                        // BaseFontSize and BaseFontName change the shared static palette object,
                        // so the font applies wherever that palette is used, not only in this
                        // mode.
                        KryptonManager.PaletteOffice2007Blue.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Blue.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        // Clearing GlobalPalette before setting GlobalPaletteMode leaves no custom
                        // palette from an earlier assignment attached to the global settings.
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.ProfessionalSystem;
                        break;
                    case KryptonConfigurationMode.ProfessionalOffice2003:
                        // The font edited here belongs to the Office 2007 Black palette, while the
                        // palette mode chosen below is ProfessionalOffice2003.
                        KryptonManager.PaletteOffice2007Black.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Black.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.ProfessionalOffice2003;
                        break;
                    case KryptonConfigurationMode.Office2007Blue:
                        KryptonManager.PaletteOffice2007Blue.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Blue.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.Office2007Blue;
                        break;
                    case KryptonConfigurationMode.Office2007Black:
                        KryptonManager.PaletteOffice2007Black.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Black.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.Office2007Black;
                        break;
                    case KryptonConfigurationMode.Office2007Silver:
                        KryptonManager.PaletteOffice2007Silver.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Silver.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.Office2007Silver;
                        break;
                    case KryptonConfigurationMode.Office2010Blue:
                        // The Office 2010 and Sparkle modes reuse the Office 2007 palettes for
                        // their font. Office2010Blue and SparkleBlue edit the Blue palette,
                        // Office2010Black and SparkleOrange the Black one, and Office2010Silver
                        // and SparklePurple the Silver one.
                        KryptonManager.PaletteOffice2007Blue.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Blue.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.Office2010Blue;
                        break;
                    case KryptonConfigurationMode.Office2010Black:
                        KryptonManager.PaletteOffice2007Black.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Black.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.Office2010Black;
                        break;
                    case KryptonConfigurationMode.Office2010Silver:
                        KryptonManager.PaletteOffice2007Silver.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Silver.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.Office2010Silver;
                        break;
                    case KryptonConfigurationMode.SparkleBlue:
                        KryptonManager.PaletteOffice2007Blue.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Blue.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.SparkleBlue;
                        break;
                    case KryptonConfigurationMode.SparkleOrange:
                        KryptonManager.PaletteOffice2007Black.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Black.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.SparkleOrange;
                        break;
                    case KryptonConfigurationMode.SparklePurple:
                        KryptonManager.PaletteOffice2007Silver.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Silver.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.SparklePurple;
                        break;
                    // KryptonDefaultMode produces the same settings as the Office2007Blue case
                    // above.
                    case KryptonConfigurationMode.KryptonDefaultMode:
                        KryptonManager.PaletteOffice2007Blue.BaseFontSize = 8.25F;
                        KryptonManager.PaletteOffice2007Blue.BaseFontName = "Microsoft Sans Serif";

                        kManager.GlobalAllowFormChrome = true;
                        kManager.GlobalApplyToolstrips = true;
                        kManager.GlobalPalette         = null;
                        kManager.GlobalPaletteMode     = PaletteModeManager.Office2007Blue;
                        break;
                    default:
                        // Unlisted values undo the explicit settings by resetting chrome,
                        // toolstrips, palette and palette mode. The palette fonts stay as earlier
                        // calls set them, and the captions above are still applied.
                        kManager.ResetGlobalAllowFormChrome();
                        kManager.ResetGlobalApplyToolstrips();
                        kManager.ResetGlobalPalette();
                        kManager.ResetGlobalPaletteMode();
                        break;
                }
            }
        }
    }
}
