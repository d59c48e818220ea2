// The test classes share process-wide state (UserMessage, Thread.CurrentPrincipal, the open WinForms windows and
// their modal dialogs) and Mono's Windows Forms is not safe across threads: the classes run one after the other.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]
