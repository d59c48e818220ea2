using System;
using System.Collections.Generic;

namespace GallaTor.Data;

/// <summary>
/// Utilise Queue de .NET Core 3.1, mais l'interface implémente aussi ICollection, pour supporter le constructeur de class deux fois...
/// </summary>
public sealed class SqlCommandsQueue : Queue<UpdateSqlCommand>, ICollection<UpdateSqlCommand>
{
    #region Interface ICollection

    public bool IsReadOnly => false;

    //Dans notre utilisation, on ne supporte pas les méthodes suivantes
    public new void Add(UpdateSqlCommand item) => throw new NotImplementedException();

    public new void Clear() => base.Clear();

    public void CopyTo(UpdateSqlCommand[] array, int arrayIndex) => base.CopyTo(array, arrayIndex);

    public new bool Remove(UpdateSqlCommand item) => throw new NotImplementedException();

    public new bool Contains(UpdateSqlCommand item) => base.Contains(item);

    public new int Count => base.Count;

    #endregion
}
