using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace GallaTor.Extensions
{
  public static class ImageExtensions
  {
    public static Stream ToStream(this Image img)
    {
      if (img == null)
      {
        return null;
      }

      var ret = new MemoryStream();

      // An image made in memory has no encoder for its raw format, so it is saved as PNG.
      img.Save(ret, img.RawFormat.Equals(ImageFormat.MemoryBmp) ? ImageFormat.Png : img.RawFormat);

      // Rewind so callers read the image from the first byte.
      ret.Position = 0;

      return ret;
    }
  }
}
