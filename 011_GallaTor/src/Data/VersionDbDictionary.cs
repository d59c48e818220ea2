using System.Collections.Generic;

namespace GallaTor.Data;

/// <summary>
/// Dictionnaire des versions de base de données par identifiant de base de données
/// </summary>
public sealed class VersionDbDictionary : Dictionary<DBId, VersionDb>
{
}
