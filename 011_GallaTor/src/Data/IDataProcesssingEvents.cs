namespace GallaTor.Data
{
    /// <summary>
    /// Ensemble des événements de traitement des données : exécution de requêtes et chargement.
    /// </summary>
    public interface IDataProcesssingEvents : IDataLoading, IDataQueryExecEvents
    {
    }
}
