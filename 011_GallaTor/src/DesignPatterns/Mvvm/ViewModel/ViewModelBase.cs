using System;
using GallaTor.Core;
using GallaTor.DesignPatterns.Mvvm.Model;

/// <summary>
/// Provides the base of the view models
/// </summary>
namespace GallaTor.DesignPatterns.Mvvm.ViewModel;

/// <summary>
/// Base of a view model over a model (the model may be null)
/// </summary>
public abstract class ViewModelBase : NotifyPropertyChangedObject, IRequestDoEvents
	{
	/// <summary>
	/// Initializes a new view model over <paramref name="model"/>
	/// </summary>
	/// <param name="model">Model shown by this view model, or null</param>
	protected ViewModelBase(ModelBase? model)
		{
		Model = model;
		VMUid = Guid.NewGuid();
		}

	/// <summary>
	/// Gets the model shown by this view model
	/// </summary>
	protected ModelBase? Model { get; }

	/// <summary>
	/// Gets the unique id of this view model instance
	/// </summary>
	public Guid VMUid { get; }

	/// <inheritdoc />
	public event EventHandler? RequestDoEvents;

	/// <summary>
	/// Asks the view to process its pending work (raises <see cref="RequestDoEvents"/>)
	/// </summary>
	/// <param name="e">An <see cref="EventArgs"/> that contains the event data.</param>
	protected virtual void OnRequestDoEvents(EventArgs e) => RequestDoEvents?.Invoke(this, e);
	}
