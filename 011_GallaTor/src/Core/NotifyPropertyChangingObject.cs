using System;
using System.ComponentModel;
using System.Linq.Expressions;

namespace GallaTor.Core;

public abstract class NotifyPropertyChangingObject : NotifyPropertyChangedObject, INotifyPropertyChanging
{
    /// <summary>
    /// Occurs when a property value is changing.
    /// </summary>
    public event PropertyChangingEventHandler? PropertyChanging;

    /// <summary>
    /// Raises all PropertyChanging listeners
    /// </summary>
    public void RaisePropertyChanging() => RaisePropertyChanging(string.Empty);

    /// <summary>
    /// Raises the PropertyChanging event
    /// </summary>
    /// <param name="propertyName">Name of the property where to raise the event.</param>
    protected void RaisePropertyChanging(string propertyName)
    {
        // raise the event
        OnPropertyChanging(new PropertyChangingEventArgs(propertyName));
    }

    /// <summary>
    /// Executes the PropertyChangingEventHandler
    /// </summary>
    /// <param name="e">An <see cref="PropertyChangingEventArgs"/> that contains the event data.</param>
    protected virtual void OnPropertyChanging(PropertyChangingEventArgs e)
    {
        // make a reference to the event
        PropertyChangingEventHandler? handler = PropertyChanging;

        // if the even has an invocation list, then there are listeners registered
        handler?.Invoke(this, e);
    }

    /// <summary>
    /// Executes the PropertyChangingEventHandler
    /// </summary>
    protected virtual void OnPropertyChanging() => PropertyChanging?.Invoke(this, new PropertyChangingEventArgs(string.Empty));

    /// <summary>
    /// If you know you are going to send the event, but are not ready to send yet, you can use this method to send the event
    /// and automatically have the name of the property being raised.
    /// </summary>
    /// <typeparam name="T">The type of the property that is being raised this event for</typeparam>
    /// <param name="exp">The <see cref="Expression"/> location of the property that is changing.</param>
    [Obsolete("Utilisez NameOf() à la place")]
    protected void RaisePropertyChanging<T>(Expression<Func<T>> exp)
    {
        if (exp is null)
        {
            throw new ArgumentNullException(nameof(exp));
        }

        // quick runtime cast validation that this is a MemberExpression
        if (exp.Body is MemberExpression execExpressionBody)
        {
            string name = execExpressionBody.Member.Name;
            RaisePropertyChanging(name);
        }
    }
}
