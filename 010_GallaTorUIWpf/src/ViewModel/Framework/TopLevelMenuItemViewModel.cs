/*
 * Top-level menu header: text only, IsTopLevel true, no command, icon or shortcut.
 */
namespace GallaTor.UI.Wpf.ViewModel.Framework
{
    public class TopLevelMenuItemViewModel : MenuItemViewModel
    {
        public TopLevelMenuItemViewModel(string menuText) : base(menuText, null, null, false, string.Empty, true)
        {}
    }
}
