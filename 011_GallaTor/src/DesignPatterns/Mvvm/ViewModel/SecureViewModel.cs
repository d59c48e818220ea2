using GallaTor.DesignPatterns.Mvvm.Model;

/// <summary>
/// Provides the base of the view models of controls
/// </summary>
namespace GallaTor.DesignPatterns.Mvvm.ViewModel;

/// <summary>
/// Base of the view models of controls
/// </summary>
public abstract class SecureViewModel : ViewModelBase
	{
	/// <summary>
	/// Initializes a new view model over <paramref name="model"/>
	/// </summary>
	/// <param name="model">Model shown by this view model, or null</param>
	protected SecureViewModel(ModelBase? model) : base(model)
		{
		}
	}
