/*
 * Base window that reacts to its view model. A DataContext implementing IRequestClose closes the
 * window on RequestClose, and one implementing IRequestDoEvents makes the window flush pending
 * dispatcher work on RequestDoEvents.
 */
using System.Windows;
using System.Windows.Threading;
using GallaTor.DesignPatterns.Mvvm.ViewModel;
using GallaTor.DesignPatterns.Mvvm.Commands;

namespace GallaTor.UI.Wpf.Core
{
    public class BaseWindow : Window
    {
        public BaseWindow() : base()
        {
            this.DataContextChanged += OnDataContextChanged;
        }

        protected void DoEvents()
        {
            if (this.Dispatcher == null) return;
            this.Dispatcher.Invoke(DispatcherPriority.Background, new System.Action(delegate
            { })); // le corps de la methode reste vide
        }

        protected virtual void OnDataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // The two checks are independent, so a view model implementing both interfaces gets
            // both handlers.
            if (e.NewValue is IRequestClose newVm) newVm.RequestClose += (s, ev) => { Close(); };
            
            if (e.NewValue is IRequestDoEvents newVmdoe) newVmdoe.RequestDoEvents += (s, ev) => { DoEvents(); };
        }
    }
}
