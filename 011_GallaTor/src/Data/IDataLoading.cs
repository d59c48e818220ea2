/*
 * Contract for data loaders: begin, progress and end loading events, the inherited processing
 * event, and IsDataLoading.
 */
using System;


namespace GallaTor.Data
{
    public interface IDataLoading : IDataProcessingBasicEvent
    {
        event EventHandler<BeginLoadDataEventArgs> BeginLoadData;
        event EventHandler<DataLoadingEventArgs> DataLoading;
        event EventHandler<EndLoadDataEventArgs> EndLoadData;

        bool IsDataLoading { get; }
    }
}
