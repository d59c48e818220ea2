/*
 * Contract for query runners: begin, end and error events around execution, plus the
 * IsExecutingQuery flag.
 */
using System;


namespace GallaTor.Data
{
    public interface IDataQueryExecEvents : IDataProcessingBasicEvent
    {
        event EventHandler<BeginExecQueryEventArgs> BeginExecQuery;
        event EventHandler<EndExecQueryEventArgs> EndExecQuery;
        event EventHandler<ExecQueryErrorEventArgs> ExecQueryError;

        bool IsExecutingQuery { get; }
    }
}
