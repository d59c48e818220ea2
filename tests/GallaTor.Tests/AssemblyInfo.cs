using Xunit;

// The tests run one after the other: Mono's Windows Forms and its printer list (PrinterSettings) are not safe when
// windows are shown or printers loaded from several threads at once (a modal box in one test hangs another's window).
[assembly: CollectionBehavior(DisableTestParallelization = true)]
