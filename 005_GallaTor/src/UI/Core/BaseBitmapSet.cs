/*
 * Abstract set of bitmaps keyed by an integer index, with one declared size for the whole set.
 * Derived classes register images through AddIcon or AddImage. Each index can be used only once.
 * GrabImage returns the registered bitmap, or a placeholder picked from BitmapSize when the index
 * is unknown.
 */
namespace GallaTor.UI.Core
{
    using GallaTor.Extensions;
    using System;
    using System.Collections.Generic;
    using System.Drawing;

    public abstract class BaseBitmapSet
    {
        /// <summary>
        /// Keys are unique because AddImage refuses a duplicate index instead of replacing the
        /// entry.
        /// </summary>
        private readonly Dictionary<Int32, Bitmap> _dic;

        protected BaseBitmapSet(BitmapSetSize size)
        {
            _dic = new Dictionary<Int32, Bitmap>();
            BitmapSize = size;
        }

        /// <summary>
        /// Identifie la taille des bitmaps à constituer pour ce set 
        /// </summary>
        public BitmapSetSize BitmapSize { get; }

        protected void AddIcon(Int32 idx, Icon icon)
        {
            if (icon == null)
            {
                throw new ArgumentNullException("icon");
            }

            // The icon is converted to a Bitmap once, when it is added. Only the converted bitmap
            // is stored.
            AddImage(idx, icon.ToBitmap());
        }

        protected void AddImage(Int32 idx, Bitmap image)
        {
            if (image == null)
            {
                throw new ArgumentNullException("image");
            }

            // A second add for the same index throws, and the index is formatted into the message.
            if (_dic.ContainsKey(idx))
            {
                throw new InvalidOperationException(
                         CB_UI_Core.BaseIconSet_AddImage_InvalidOperatioException.ToFormatInvariant(idx)
                        );
            }

            _dic.Add(idx, image);
        }


        /// <summary>
        /// An unknown index never throws. For example, in an Icon32 set where index 7 was never
        /// added, GrabImage(7) returns no_icon_32.
        /// </summary>
        public Bitmap GrabImage(Int32 idx)
        {
            if (_dic.ContainsKey(idx))
            {
                return _dic[idx];
            }
            else
            {

                switch (BitmapSize)
                {
                    case BitmapSetSize.Icon16:
                        return CB_UI_Core.no_icon;
                    case BitmapSetSize.Icon32:
                        return CB_UI_Core.no_icon_32;
                    case BitmapSetSize.Icon48:
                        return CB_UI_Core.no_icon_48;
                    case BitmapSetSize.Icon96:
                        return CB_UI_Core.no_icon_96;
                    // AnySize and any unlisted value both fall back to the 48-pixel placeholder.
                    case BitmapSetSize.AnySize:
                        return CB_UI_Core.no_icon_48;
                    default:
                        return CB_UI_Core.no_icon_48;
                }
            }

        }

    }
}
