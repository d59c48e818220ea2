namespace GallaTor.Net.Http
{
    /// <summary>
    /// Appel API avec Payload (contenu du Body)
    /// </summary>
    /// <typeparam name="TRequest"></typeparam>
    public interface IRequestApiCall<TRequest> : IApiCall
    {
        TRequest Payload { get; init; }
    }
}
