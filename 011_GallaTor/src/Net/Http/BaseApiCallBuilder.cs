/*
 * Base for builders whose API calls all share one route; each call combines that route with a
 * version and, optionally, a typed payload.
 */
using System.Net.Http;

namespace GallaTor.Net.Http;

public abstract class BaseApiCallBuilder
{
    public BaseApiCallBuilder(string baseRoute) => this.BaseRoute = baseRoute;

    protected string BaseRoute { get; init; }

    protected EmptyApiCall NewEmptyCall(HttpMethod method, int version)
    {
        return new EmptyApiCall(method, this.BaseRoute, version);
    }

    protected ApiCall<TRequest> NewRequestCall<TRequest>(HttpMethod method, int version, TRequest payload)
    {
        return new ApiCall<TRequest>(method, this.BaseRoute, version, payload);
    }
}
