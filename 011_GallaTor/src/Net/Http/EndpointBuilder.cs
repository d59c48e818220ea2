/*
 * Builds a relative endpoint string from a starting route, slash-joined path segments and a set of
 * unique query parameters. The typed AddParam overloads turn their values into invariant-culture
 * text and pass it to the string overload, which rejects repeated keys. ToString assembles the
 * path and query on demand without changing any state.
 */
using GallaTor.Extensions;
using System.Globalization;

namespace GallaTor.Net.Http;

public sealed class EndpointBuilder : IEndpointBuilder
{
    private readonly Dictionary<string, string> _endpointParams;
    private string _endpointPath;

    internal EndpointBuilder(string baseRoute)
    {
        this._endpointPath = baseRoute;
        this._endpointParams = [];
    }

    /// <summary>
    /// Keys and values are joined as stored, with no escaping, and with no parameters the bare path
    /// is returned. Example: route "api/v1", then AddPath("users") and AddParam("id", 5), gives
    /// "api/v1/users?id=5".
    /// </summary>
    public override string ToString()
    {
        string endpoint = this._endpointPath;
        if (this._endpointParams.Count > 0)
        {
            List<string> keyvalueparams = [];

            foreach (KeyValuePair<string, string> param in this._endpointParams)
            {
                keyvalueparams.Add(param.Key + "=" + param.Value);
            }

            string concatenatedParameters = string.Join('&', keyvalueparams);

            endpoint = endpoint + "?" + concatenatedParameters;
        }

        return endpoint;
    }

    public void AddPath(string relativePath)
    {
        ArgumentNullException.ThrowIfNull(relativePath, nameof(relativePath));

        // A separator is inserted only when the path does not already end with one, so "api/" plus
        // "users" gives "api/users" rather than "api//users".
        if (this._endpointPath.EndsWith('/'))
        {
            this._endpointPath += relativePath;
        }
        else
        {
            this._endpointPath = this._endpointPath + "/" + relativePath;
        }
    }

    public void AddPath(params string[] pathParts)
    {
        // An empty array leaves the path unchanged. Parts are checked for null one at a time, so
        // parts before a null one stay appended.
        foreach (string part in pathParts)
        {
            this.AddPath(part);
        }
    }

    /// <exception cref="InvalidOperationException">
    ///     <br />
    ///     Lorsque le nom d'un parmetre existant est fourni.<br />
    /// </exception>
    public void AddParam(string key, string value)
    {
        if (this._endpointParams.ContainsKey(key))
        {
            throw new InvalidOperationException(CB_Net_Http.EndpointBuilder_AddParam_InvalidOperationException.ToFormatInvariant(key));
        }

        this._endpointParams.Add(key, value);
    }

    /// <summary>
    /// The pattern has no fraction or offset, so sub-second precision and the DateTime kind are not
    /// carried into the text.
    /// </summary>
    public void AddParam(string key, DateTime value) => this.AddParam(key, value.ToCustomString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture));

    public void AddParam(string key, DateOnly value) => this.AddParam(key, value.ToCustomString("yyyy-MM-dd", CultureInfo.InvariantCulture));

    public void AddParam(string key, TimeOnly value) => this.AddParam(key, value.ToCustomString("HH:mm:ss", CultureInfo.InvariantCulture));

    public void AddParam(string key, int value) => this.AddParam(key, value.ToString(CultureInfo.InvariantCulture));

    public void AddParam(string key, byte value) => this.AddParam(key, value.ToString(CultureInfo.InvariantCulture));

    /// <summary>
    /// Writes lowercase "true" or "false", unlike bool.ToString, which gives "True" or "False".
    /// </summary>
    public void AddParam(string key, bool value)
    {
        if (value)
        {
            this.AddParam(key, "true");
        }
        else
        {
            this.AddParam(key, "false");
        }
    }
}
