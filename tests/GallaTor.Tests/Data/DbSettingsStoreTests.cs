/*
 * Checks that the settings store registered through the service collection keeps one IDbSettings
 * object per DBId, hands back that same object later, and returns null for an id that was never
 * stored.
 */
using GallaTor.Data;
using GallaTor.Data.Common;
using GallaTor.Data.Startup;
using Microsoft.Extensions.DependencyInjection;
using Xunit;

namespace GallaTor.Tests.Data;

public sealed class ComptaDbSettings : IDbSettings
{
    public DatabaseTypeEnum DatabaseType => DatabaseTypeEnum.PostgreSql;
}

public class DbSettingsStoreTests
{
    [Fact]
    public void SettingsStoredAndRetrievedThroughDI()
    {
        using var provider = new ServiceCollection().RegisterDBSettingsStore().BuildServiceProvider();
        var settings = new ComptaDbSettings();

        // Stores through one resolution and reads through a second, so the test passes only when
        // both resolutions see the same stored entries.
        provider.GetRequiredService<IDbSettingsStore>().StoreDbSettings(new DBId("COMPTA"), settings);
        var store = provider.GetRequiredService<IDbSettingsStore>();

        Assert.Same(settings, store.RetrieveDbSettings(new DBId("COMPTA")));
        Assert.Null(store.RetrieveDbSettings(new DBId("PAIE")));
    }
}
