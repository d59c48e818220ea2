using System;
using System.Windows.Input;
using GallaTor.DesignPatterns.Mvvm.Commands;
using GallaTor.DesignPatterns.Mvvm.Model;

/// <summary>
/// Provides the base of the view models that can close their view
/// </summary>
namespace GallaTor.DesignPatterns.Mvvm.ViewModel;

/// <summary>
/// Base of a view model that asks its view to close through <see cref="CloseCommand"/>
/// </summary>
public abstract class ClosableViewModel : ViewModelBase, IRequestClose
	{
	/// <summary>
	/// Initializes a new view model over <paramref name="model"/>
	/// </summary>
	/// <param name="model">Model shown by this view model, or null</param>
	protected ClosableViewModel(ModelBase? model) : base(model)
		{
		CloseCommand = new CloseRequestCommand(this);
		}

	/// <inheritdoc />
	public event EventHandler? RequestClose;

	/// <inheritdoc />
	public ICommand CloseCommand { get; }

	/// <summary>
	/// Asks the view to close (raises <see cref="RequestClose"/>)
	/// </summary>
	/// <param name="e">An <see cref="EventArgs"/> that contains the event data.</param>
	protected virtual void OnRequestClose(EventArgs e) => RequestClose?.Invoke(this, e);

	/// <summary>
	/// Command that always runs and raises the close request of its view model
	/// </summary>
	private sealed class CloseRequestCommand(ClosableViewModel owner) : ICommand
		{
		public event EventHandler? CanExecuteChanged { add { } remove { } }

		public bool CanExecute(object? parameter) => true;

		public void Execute(object? parameter) => owner.OnRequestClose(EventArgs.Empty);
		}
	}
