using System;

namespace GallaTor.Wrappers
{
	/// <summary>
	/// Wrapper sur DateTime, utilisé notamment pour le Testing
	/// </summary>
	public interface IDateTime
    {
        DateTime Now { get; }

        DateTime UtcNow { get; }
    }
}
