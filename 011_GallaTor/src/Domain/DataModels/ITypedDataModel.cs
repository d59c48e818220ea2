using System;

namespace GallaTor.Domain.DataModels
{
    /// <summary>
    /// Interface commune pour un data model typé sur sa clé d'identification (model primaire d'un repository)
    /// </summary>
    /// <typeparam name="TId"></typeparam>
    /// <typeparam name="TDataModel"></typeparam>
    public interface ITypedDataModel<TId, TDataModel> : IEquatable<TDataModel>, IDataModel where TId : class, IDataModelKey where TDataModel : class, IDataModel
    {
        public TId Id { get; }

    }
}
