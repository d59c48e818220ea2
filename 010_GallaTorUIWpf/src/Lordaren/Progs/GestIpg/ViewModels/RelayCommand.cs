using System;
using System.Diagnostics;
using System.Windows.Input;

namespace Lordaren.Progs.GestIpg.ViewModels
{
    /// <summary>
    ///     Classe de gestion de commande dépendant d'un paramètre
    /// </summary>
    public class RelayCommand<T> : ICommand
    {
        /// <summary>
        ///     Méthode à exécuter quand la commande est activée
        /// </summary>
        private readonly Action<T> _execute;

        /// <summary>
        ///     Méthode à exécuter quand on évalue la possibilité d'exécuter la commande
        /// </summary>
        private readonly Predicate<T> _canExecute;

        /// <summary>
        ///     Initialise un nouvelle instance de type <see cref="RelayCommand{T}" />
        /// </summary>
        /// <param name="execute">Méthode à exécuter</param>
        public RelayCommand(Action<T> execute) : this(execute, null)
        {
        }

        /// <summary>
        ///     Initialise un nouvelle instance de type <see cref="RelayCommand{T}" />
        /// </summary>
        /// <param name="execute">Méthode à exécuter</param>
        /// <param name="canExecute">Méthode pour déterminer la possibilité d'exécuter la commande</param>
        public RelayCommand(Action<T> execute, Predicate<T> canExecute)
        {
            // A null execute fails here at construction rather than later on the first Execute.
            _execute = execute ?? throw new ArgumentNullException("execute");
            _canExecute = canExecute;
        }

        [DebuggerStepThrough]
        public bool CanExecute(object parameter)
        {
            // With no predicate the command is always executable; otherwise the parameter is cast
            // to T, so a parameter of another type throws InvalidCastException, and a null
            // parameter throws when T is a value type.
            return _canExecute == null || _canExecute((T) parameter);
        }

        /// <summary>Déclenchée lors du changement du résultat de la méthode <see cref="CanExecute" /></summary>
        public event EventHandler CanExecuteChanged
        {
            // Subscribers go to CommandManager.RequerySuggested, so WPF re-queries CanExecute on
            // its own input events; there is no way to raise the change by hand from this class.
            add => CommandManager.RequerySuggested += value;
            remove => CommandManager.RequerySuggested -= value;
        }

        /// <summary>
        ///     Invoque la méthod <see cref="_execute"/>
        /// </summary>
        public void Execute(object parameter)
        {
            // Same cast rule as CanExecute: the bound parameter must be convertible to T.
            _execute((T) parameter);
        }
    }
}
