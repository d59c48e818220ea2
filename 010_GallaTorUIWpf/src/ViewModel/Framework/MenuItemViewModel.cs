/*
 * Bindable model for one menu entry: text, command, icon, checkable flag, shortcut text, enabled
 * state and a list of child entries for submenus. The public constructors all chain into the
 * protected one, which stores the values, marks the entry enabled and creates an empty child list.
 * The constructors that take a RoutedUICommand read the menu text from that command. Each settable
 * property raises PropertyChanged only when its value actually changes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Input;
using System.Windows.Media;

namespace GallaTor.UI.Wpf.ViewModel.Framework
{
    public class MenuItemViewModel : FrameworkViewModel
    {
        private string _menuText;
        private ICommand _command;
        private ImageSource _icone;
        private bool _isCheckable;
        private string _shortcutText;
        private bool _isEnabled;

        /// <summary>
        /// Takes the menu text from command.Text and uses an empty shortcut text; a null command
        /// throws ArgumentNullException before any field is set.
        /// </summary>
        public MenuItemViewModel(
            RoutedUICommand command,
            ImageSource icone,
            bool isCheckable) : this(CommandGiveText(command), command, icone, isCheckable, string.Empty)
        {
        }

        public MenuItemViewModel(
            RoutedUICommand command,
            ImageSource icone,
            bool isCheckable,
            string shortcutText) : this(CommandGiveText(command), command, icone, isCheckable, shortcutText)
        {
        }

        public MenuItemViewModel(
            string        menuText,
            ICommand      command,
            ImageSource   icone,
            bool          isCheckable) : this(menuText, command, icone, isCheckable, string.Empty)
        {
        }

        public MenuItemViewModel(
            string menuText,
            ICommand command,
            ImageSource icone,
            bool isCheckable,
            string shortcutText) : this(menuText, command, icone, isCheckable, shortcutText, false)
        {
        }

        /// <summary>
        /// Only this constructor can set IsTopLevel; every public constructor passes false, so
        /// top-level entries come from a derived class.
        /// </summary>
        protected MenuItemViewModel(
            string menuText, 
            ICommand command, 
            ImageSource icone, 
            bool isCheckable, 
            string shortcutText, 
            bool isTopLevel)
        {
            this._menuText = menuText;
            this._command = command;
            this._icone = icone;
            this._isCheckable = isCheckable;
            this._shortcutText = shortcutText;
            IsTopLevel = isTopLevel;
            // New entries start enabled; IsEnabled is not derived from the command's CanExecute in
            // this class.
            _isEnabled = true;
            // The list is created once and exposed through a getter-only property, so callers add
            // submenu entries to it rather than replacing it.
            MenuItems = new List<MenuItemViewModel>();
        }

        /// <summary>
        /// Static so it can run inside the constructor initializer chain, before the instance
        /// exists.
        /// </summary>
        private static string CommandGiveText(RoutedUICommand command)
        {
            if (command == null) throw new ArgumentNullException("command");
            return command.Text;
        }

        public string MenuText
        {
            get => this._menuText;

            set
            {
                // String inequality compares content, so assigning equal text raises nothing.
                if (value != this._menuText)
                {
                    this._menuText = value;
                    RaisePropertyChanged(nameof(MenuText));
                }
            }
        }

        public ICommand Commande
        {
            get => this._command;

            set
            {
                // The static Equals handles a null old or new value without throwing.
                if (!Equals(value, this._command))
                {
                    this._command = value;
                    RaisePropertyChanged(nameof(Commande));
                }
            }
        }

        public ImageSource Icone
        {
            get => this._icone;

            set
            {
                if (!Equals(value, this._icone))
                {
                    this._icone = value;
                    RaisePropertyChanged(nameof(Icone));
                }
            }
        }

        public bool IsCheckable
        {
            get => this._isCheckable;

            set
            {
                if (value != this._isCheckable)
                {
                    this._isCheckable = value;
                    RaisePropertyChanged(nameof(IsCheckable));
                }
            }
        }

        public string ShortcutText
        {
            get => this._shortcutText;

            set
            {
                if (value != this._shortcutText)
                {
                    this._shortcutText = value;
                    RaisePropertyChanged(nameof(ShortcutText));
                }
            }
        }

        public bool IsTopLevel {
            get;
        }

        public bool IsEnabled
        {
            get => this._isEnabled;

            set
            {
                if (value != this._isEnabled)
                {
                    this._isEnabled = value;
                    RaisePropertyChanged(nameof(IsEnabled));
                }
            }
        }

        public IList<MenuItemViewModel> MenuItems {
            get;
        }
    }
}
