// Stand-in (tests under Mono only): the System.Windows.Input type of PresentationCore that the 010 menu view model
// names in its constructors; the tests build menu items from plain commands.
namespace System.Windows.Input;

public class RoutedUICommand
{
}
