using System;
using System.ComponentModel;
using System.Linq.Expressions;

namespace GallaTor.Core;

public abstract class NotifyPropertyChangedObject : INotifyPropertyChanged
{
    /// <summary>
    /// Occurs when a property value changes.
    /// </summary>
    public event PropertyChangedEventHandler? PropertyChanged;

    /// <summary>
    /// Raises all PropertyChanged listeners
    /// </summary>
    public void RaisePropertyChanged() => RaisePropertyChanged(string.Empty);

    /// <summary>
    /// Raises the PropertyChanged event
    /// </summary>
    /// <param name="propertyName">Name of the property where to raise the event.</param>
    protected void RaisePropertyChanged(string propertyName)
    {
        // raise the event
        OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
    }

    /// <summary>
    /// Executes the PropertyChangedEventHandler
    /// </summary>
    /// <param name="e">An <see cref="PropertyChangedEventArgs"/> that contains the event data.</param>
    protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
    {
        // make a reference to the event
        PropertyChangedEventHandler? handler = PropertyChanged;

        // if the even has an invocation list, then there are listeners registered
        handler?.Invoke(this, e);
    }

    /// <summary>
    /// Executes the PropertyChangedEventHandler
    /// </summary>
    protected virtual void OnPropertyChanged() => PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(string.Empty));

    /// <summary>
    /// If you know you are going to send the event, but are not ready to send yet, you can use this method to send the event
    /// and automatically have the name of the property being raised.
    /// </summary>
    /// <typeparam name="T">The type of the property that is being raised this event for</typeparam>
    /// <param name="exp">The <see cref="Expression"/> location of the property that is changing.</param>
    [Obsolete("Utilisez NameOf() à la place")]
    protected void RaisePropertyChanged<T>(Expression<Func<T>> exp)
    {
        if (exp is null)
        {
            throw new ArgumentNullException(nameof(exp));
        }

        // quick runtime cast validation that this is a MemberExpression
        if (exp.Body is MemberExpression execExpressionBody)
        {
            string name = execExpressionBody.Member.Name;
            RaisePropertyChanged(name);
        }
    }
}
