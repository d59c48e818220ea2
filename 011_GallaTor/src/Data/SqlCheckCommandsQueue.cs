using System;
using System.Collections.Generic;

namespace GallaTor.Data;

/// <summary>
/// Utilise Queue de .NET Core 3.1, mais l'interface implémente aussi ICollection, pour supporter le constructeur de class deux fois...
/// </summary>
public sealed class SqlCheckCommandsQueue : Queue<SqlCheckCommand>, ICollection<SqlCheckCommand>
{
    #region Interface ICollection

    public bool IsReadOnly => false;

    //Dans notre utilisation, on ne supporte pas les méthodes suivantes
    public new void Add(SqlCheckCommand item) => throw new NotImplementedException();

    public new void Clear() => base.Clear();

    public void CopyTo(SqlCheckCommand[] array, int arrayIndex) => base.CopyTo(array, arrayIndex);

    public new bool Remove(SqlCheckCommand item) => throw new NotImplementedException();

    public new bool Contains(SqlCheckCommand item) => base.Contains(item);

    public new int Count => base.Count;

    #endregion
}
