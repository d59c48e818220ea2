/*
 * Keeps database settings in memory per DBId; a later store for the same id replaces the earlier
 * one.
 */
using System.Collections.Generic;

namespace GallaTor.Data;

public sealed class DBSettingsStore : IDbSettingsStore
{
    private readonly Dictionary<DBId, IDbSettings> _innerDictionary = [];

    public IDbSettings RetrieveDbSettings(DBId dbId)
    {
        _innerDictionary.TryGetValue(dbId, out IDbSettings? dbSettings);
        // An unknown id returns null despite the non-nullable return type.
        return dbSettings!;
    }

    public void StoreDbSettings(DBId dbId, IDbSettings dbSettings)
    {
        if (!_innerDictionary.ContainsKey(dbId))
        {
            _innerDictionary.Add(dbId, dbSettings);
            return;
        }

        _innerDictionary[dbId] = dbSettings;
    }
}
