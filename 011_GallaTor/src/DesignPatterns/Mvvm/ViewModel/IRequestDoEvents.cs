using System;

/// <summary>
/// Provides behavior for request to let the UI process its pending work
/// </summary>
namespace GallaTor.DesignPatterns.Mvvm.ViewModel;

/// <summary>
/// Expose the ability to ask the view for a DoEvents
/// </summary>
public interface IRequestDoEvents
	{
	/// <summary>
	/// Handler for a DoEvents request of the current UI
	/// </summary>
	event EventHandler? RequestDoEvents;
	}
