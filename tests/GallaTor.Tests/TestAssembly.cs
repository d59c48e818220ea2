using Xunit;

// The library keeps process-wide state (MessageLogger, UserMessage, PromptUser, resource managers, the printer list),
// and Mono's X11 Windows Forms cannot make windows on several threads at once: test classes run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]
