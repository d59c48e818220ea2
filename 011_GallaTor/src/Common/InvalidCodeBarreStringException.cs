using System;
using GallaTor.Extensions;


/// <summary>
/// Provides <see cref="InvalidCodeBarreStringException"/>.
/// </summary>
namespace GallaTor.Common;

/// <summary>
/// The exception that is thrown when a string cannot be converted in code barre 128 chart.
/// </summary>
public class InvalidCodeBarreStringException : Exception
	{
	/// <summary>
	/// Initializes a new instance of the <see cref="InvalidCodeBarreStringException"/> class.
	/// </summary>
	/// <param name="invalidString">The invalid string.</param>
	/// <param name="invalidChar">The invalid character.</param>
	public InvalidCodeBarreStringException (string invalidString, string invalidChar)
		: base(CB_Common.InvalidCodeBarreStringException_Message.ToFormatInvariant(invalidString, invalidChar))
		{ }
	}
