namespace GallaTor.Net.Http
{
    /// <summary>
    /// Interface représentant le endpoint d'un appel API
    /// </summary>
    public interface IEndpoint
    {
        string Endpoint { get; }

    }
}
