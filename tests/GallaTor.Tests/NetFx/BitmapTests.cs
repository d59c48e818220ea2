/*
 * Tests an image set keyed by index and the conversion of an image to a stream. An unknown index
 * is expected to give a blank image sized by the set, and adding an index that is already used
 * throws.
 */
using System.Drawing;
using System.Drawing.Imaging;
using GallaTor.Extensions;
using GallaTor.UI.Core;
using Xunit;

namespace GallaTor.Tests.NetFx;

public class BitmapTests
{
    /// <summary>Jeu d'images d'un programme.</summary>
    private sealed class Icones : BaseBitmapSet
    {
        public static readonly Bitmap Ok = new(32, 32);

        public Icones(BitmapSetSize taille) : base(taille) => AddImage(1, Ok);

        public void Ajouter(int idx) => AddImage(idx, new Bitmap(32, 32));
    }

    [Fact]
    public void UnIndexInconnuDonneLImageVideDeLaTailleDuJeu()
    {
        var icones = new Icones(BitmapSetSize.Icon32);

        Assert.Same(Icones.Ok, icones.GrabImage(1));
        Assert.Equal(new Size(32, 32), icones.GrabImage(7).Size);
        Assert.Equal(new Size(16, 16), new Icones(BitmapSetSize.Icon16).GrabImage(7).Size);
        Assert.Equal(new Size(96, 96), new Icones(BitmapSetSize.Icon96).GrabImage(7).Size);
        Assert.Throws<InvalidOperationException>(() => icones.Ajouter(1));
    }

    [Fact]
    public void UneImageDevientUnFluxDansSonFormat()
    {
        using var source = new MemoryStream();
        new Bitmap(5, 3).Save(source, ImageFormat.Png);
        using var image = Image.FromStream(source);

        // The stream is expected back at position 0 and in the image's own format, so it can be
        // read again at once. A null image gives null.
        using var flux = image.ToStream();

        Assert.Equal(0, flux.Position);
        using var relue = Image.FromStream(flux);
        Assert.Equal(new Size(5, 3), relue.Size);
        Assert.Equal(ImageFormat.Png, relue.RawFormat);
        Assert.Null(((Image)null).ToStream());
    }
}
