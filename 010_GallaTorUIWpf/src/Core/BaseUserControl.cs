/*
 * Base user control that lets its view model ask the view to process pending dispatcher work: when
 * the DataContext becomes an IRequestDoEvents, that view model's RequestDoEvents event is wired to
 * DoEvents.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using GallaTor.DesignPatterns.Mvvm.ViewModel;

namespace GallaTor.UI.Wpf.Core
{
    public class BaseUserControl : UserControl
    {
        public BaseUserControl()
        {
            this.DataContextChanged += OnDataContextChanged;
        }

        protected void DoEvents()
        {
            if (this.Dispatcher == null) return;
            // Invoking an empty delegate synchronously at Background priority returns only after
            // queued work of higher priority, such as layout and rendering, has run.
            this.Dispatcher.Invoke(DispatcherPriority.Background, new System.Action(delegate
            { })); // le corps de la methode reste vide
        }

        protected virtual void OnDataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if (e.NewValue is IRequestDoEvents newVm) newVm.RequestDoEvents += (s, ev) => { DoEvents(); };
        }
    }
}
