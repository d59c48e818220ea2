using System;


/// <summary>
/// Provides the control characters.
/// </summary>
namespace GallaTor.Common;

/// <summary>
/// This class provides the list of the control characters and their correspondent <see cref="string"/> representation.
/// </summary>
public static class CbControlChars
	{
	/// <summary>
	/// BackSpace.
	/// </summary>
	public const char BackSpace = '\x8';

	/// <summary>
	/// Carriage Return.
	/// </summary>
	public const char Cr = '\r';

	/// <summary>
	/// Form Feed.
	/// </summary>
	public const char FormFeed = '\xC';

	/// <summary>
	/// Line Feed.
	/// </summary>
	public const char Lf = '\n';

	/// <summary>
	/// Null.
	/// </summary>
	public const char Null = '\0';

	/// <summary>
	/// Tab.
	/// </summary>
	public const char Tab = '\t';

	/// <summary>
	/// Vertical Tab.
	/// </summary>
	public const char VertTab = '\xB';

	/// <summary>
	/// <see cref="Environment.NewLine"/>
	/// </summary>
	public static readonly string NewLine = Environment.NewLine;

	/// <summary>
	/// Carriage return and line feed.
	/// </summary>
	public static string CrLf => $"{Cr}{Lf}";
	}
