/*
 * Keyed storage for credentials and token strings, with a store and a retrieve call for each kind
 * and one shared removal by key.
 */
using System.Net;

namespace GallaTor.Security
{
    public interface ISecureStore
    {
        void Remove(string key);

        NetworkCredential Retrieve(string key);

        string RetrieveToken(string key);

        void Store(string key, NetworkCredential cred);

        void StoreToken(string key, string token);
    }
}
