/*
 * Contract for checking a database from a server name or IP, port and timeout, optionally in debug
 * mode.
 */
namespace GallaTor.Data
{
    public interface IDatabaseChecker
    {
        DBWorker DatabaseWorker { get; }
        int CurrentLibraryVersion { get; }

        bool CheckDatabase(string sqlServerNameOrIp, int serverPort, int timeOut);

        bool CheckDatabase(string sqlServerNameOrIp, int serverPort, int timeOut, bool isDebugMode);
    }
}
