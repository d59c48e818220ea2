using GallaTor.Config;
using Xunit;

namespace GallaTor.Tests.NetFx;

public class MonitorInfoTests
{
    [Fact]
    public void LEcranEstMesureSansEchelleSurLeBureauNonMisALEchelle()
    {
        var physique = MonitorInfo.PhysicalScreenSize;

        Assert.True(physique.Width > 0 && physique.Height > 0);
        Assert.Equal(physique, MonitorInfo.LogicalScreenSize);
        Assert.Equal(1f, MonitorInfo.ScreenScalingFactor);
        // Chaque lecture rend le contexte du bureau : le ramasse-miettes n'en trouve aucun encore pris.
        GC.Collect();
        GC.WaitForPendingFinalizers();
    }
}
