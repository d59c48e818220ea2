namespace GallaTor.Domain.DataModels
{
    /// <summary>
    /// Interface de marquage d'un data model (model d'un repository).
    /// </summary>
    public interface IDataModel
    {
    }

    /// <summary>
    /// Interface de marquage d'une clé d'identification de data model.
    /// </summary>
    public interface IDataModelKey
    {
    }
}
