/*
 * Describes one HTTP call without a body: its method, headers, anonymity flag, and an endpoint
 * assembled by a private EndpointBuilder. The route is fixed once from the base route and version.
 * Path segments and query parameters are then appended through the builder, and Endpoint renders
 * the result again on each read. Headers and query parameters are write-once per name, and
 * repeating a name throws InvalidOperationException.
 */
using GallaTor.Extensions;
using System.Collections.ObjectModel;
using System.IdentityModel.Tokens.Jwt;
using System.Net.Http;

namespace GallaTor.Net.Http;

public class EmptyApiCall : IApiCall
{
    private readonly string _baseRoute;
    private readonly EndpointBuilder _endpointBuilder;
    private readonly Dictionary<string, string> _httpHeaders;

    public EmptyApiCall(HttpMethod method, string baseRoute, int version)
    {
        this.Method = method;
        // The version is merged into the route by ToFormat before the builder receives it, so
        // later AddPath calls extend the versioned route.
        this._baseRoute = baseRoute.ToFormat(version);
        this._endpointBuilder = new EndpointBuilder(this._baseRoute);
        this._httpHeaders = [];
        this.IsAnonymous = false;
    }

    public HttpMethod Method { get; init; }

    /// <summary>
    /// Each read wraps the live header dictionary in a new read-only view. Callers cannot add
    /// headers through it, but it reflects later AddHttpHeader calls.
    /// </summary>
    public ReadOnlyDictionary<string, string> HttpHeaders => new(this._httpHeaders);

    public string Endpoint => this._endpointBuilder.ToString();

    /// <summary>
    /// Starts false and only SetAnonymous changes it; nothing sets it back to false.
    /// </summary>
    public bool IsAnonymous { get; private set; }

    /// <exception cref="InvalidOperationException">
    ///     Lorsque le nom d'un en-tête Http existant est
    ///     fourni.
    /// </exception>
    public void AddHttpHeader(string name, string value)
    {
        // Names are compared with the default case-sensitive string comparer, so "Authorization"
        // and "authorization" count as different headers.
        if (this._httpHeaders.ContainsKey(name))
        {
            throw new InvalidOperationException(CB_Net_Http.ApiCall_AddHttpHeader_InvalidOperationException.ToFormatInvariant(name));
        }

        this._httpHeaders.Add(name, value);
    }

    public void AddJwtToken(JwtSecurityToken token)
    {
        ArgumentNullException.ThrowIfNull(token, nameof(token));
        // Goes through AddHttpHeader, so adding a second token to the same call throws
        // InvalidOperationException instead of replacing the first.
        this.AddHttpHeader("Authorization", "Bearer " + token.RawData);
    }

    public void SetAnonymous() => this.IsAnonymous = true;

    public void AddPath(string relativePath) => this._endpointBuilder.AddPath(relativePath);

    public void AddPath(params string[] pathParts) => this._endpointBuilder.AddPath(pathParts);

    /// <inheritdoc cref="EndpointBuilder.AddParam(string, string)" />
    public void AddParam(string key, string value) => this._endpointBuilder.AddParam(key, value);

    /// <inheritdoc cref="EndpointBuilder.AddParam(string, DateTime)" />
    public void AddParam(string key, DateTime value) => this._endpointBuilder.AddParam(key, value);

    /// <inheritdoc cref="EndpointBuilder.AddParam(string, DateOnly)" />
    public void AddParam(string key, DateOnly value) => this._endpointBuilder.AddParam(key, value);

    /// <inheritdoc cref="EndpointBuilder.AddParam(string, TimeOnly)" />
    public void AddParam(string key, TimeOnly value) => this._endpointBuilder.AddParam(key, value);

    /// <inheritdoc cref="EndpointBuilder.AddParam(string, int)" />
    public void AddParam(string key, int value) => this._endpointBuilder.AddParam(key, value);

    /// <inheritdoc cref="EndpointBuilder.AddParam(string, byte)" />
    public void AddParam(string key, byte value) => this._endpointBuilder.AddParam(key, value);

    /// <inheritdoc cref="EndpointBuilder.AddParam(string, bool)" />
    public void AddParam(string key, bool value) => this._endpointBuilder.AddParam(key, value);
}
