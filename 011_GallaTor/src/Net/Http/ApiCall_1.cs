/*
 * Extends EmptyApiCall with a typed request body held in Payload.
 */
namespace GallaTor.Net.Http;

public partial class ApiCall<TRequest> : EmptyApiCall, IRequestApiCall<TRequest>
{
    public TRequest Payload { get; init; } = default!;
}
