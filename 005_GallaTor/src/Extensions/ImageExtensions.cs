using System.Drawing;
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

      img.Save(ret, img.RawFormat);

      // Rewind so callers read the image from the first byte.
      ret.Position = 0;

      return ret;
    }
  }
}
