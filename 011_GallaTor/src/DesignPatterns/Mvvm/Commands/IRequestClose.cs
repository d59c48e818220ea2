using System;
using System.Windows.Input;


/// <summary>
/// Provides behavior for request to close
/// </summary>
namespace GallaTor.DesignPatterns.Mvvm.Commands;

/// <summary>
/// Expose the ability to ask for a close
/// </summary>
public interface IRequestClose
	{
	/// <summary>
	/// Handler for a close request of the current UI
	/// </summary>
	event EventHandler? RequestClose;

	/// <summary>
	/// Gets the command to ask for a close
	/// </summary>
	ICommand CloseCommand { get; }
	}
