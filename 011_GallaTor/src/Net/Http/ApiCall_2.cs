using System.Net.Http;

namespace GallaTor.Net.Http;

/// <summary>
/// Appel API avec contenu (Payload) : constructeur appelé par <see cref="BaseApiCallBuilder"/>.
/// </summary>
public partial class ApiCall<TRequest>
{
    public ApiCall(HttpMethod method, string baseRoute, int version, TRequest payload)
        : base(method, baseRoute, version)
    {
        this.Payload = payload;
    }
}
