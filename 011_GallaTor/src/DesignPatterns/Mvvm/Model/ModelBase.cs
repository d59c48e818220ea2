using GallaTor.Core;

/// <summary>
/// Provides the base of the models behind the view models
/// </summary>
namespace GallaTor.DesignPatterns.Mvvm.Model;

/// <summary>
/// Non generic base of a model, as taken by <see cref="ViewModel.ViewModelBase"/>
/// </summary>
public abstract class ModelBase : NotifyPropertyChangingObject
	{
	}
