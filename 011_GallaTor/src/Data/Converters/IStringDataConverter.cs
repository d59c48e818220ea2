using System;


/// <summary>
/// Provides meta converter class (string is good for everything)
/// </summary>
namespace GallaTor.Data.Converters;

/// <summary>
/// Define the behavior of a description converter
/// </summary>
public interface IStringDataConverter
	{
	/// <summary>
	/// Convert from raw data to string
	/// </summary>
	/// <param name="dbValue">Value to convert</param>
	/// <returns>The converted value</returns>
	string StringConvert (object dbValue);
	}
