/// <summary>
/// Provides resource of type hash
/// </summary>
namespace GallaTor.Core;

/// <summary>
/// Yype of hash possible
/// </summary>
public enum HashType
	{
	/// <summary>
	/// MD5
	/// </summary>
	Md5,
	/// <summary>
	/// SHA256
	/// </summary>
	Sha256,
	}
