using Xunit;

// The library keeps process-wide state (MessageLogger, UserMessage, PromptUser, resource managers, the printer list):
// test classes run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]
