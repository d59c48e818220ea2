/*
 * Contract with one event that reports data processing through DataProcessingEventArgs.
 */
using System;

namespace GallaTor.Data
{
    public interface IDataProcessingBasicEvent
    {
        event EventHandler<DataProcessingEventArgs> DataProcessingEventOccured;
    }
}
