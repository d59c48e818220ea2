/*
 * Kinds of data processing events, covering query execution and data loading stages.
 */
namespace GallaTor.Objets.Core
{
    public enum DataProcessingEventType
    {
        NonDefini,
        BeginExecQuery,
        EndExecQuery,
        ExecQueryError,
        BeginLoadData,
        DataLoading,
        EndLoadData
    }
}
