using System;


/// <summary>
/// Provides root behavior for any data converters
/// </summary>
namespace GallaTor.Data.Converters;

/// <summary>
/// Generic data conversion behavior
/// </summary>
public interface IDataConverter<T>
	{
	/// <summary>
	/// Convert
	/// </summary>
	/// <param name="dbValue">Value to convert</param>
	/// <returns>The converted value</returns>
	T Convert (object dbValue);
	}
