using System;
using GallaTor.Extensions;


/// <summary>
/// Provides <see cref="InvalidRibException"/>.
/// </summary>
namespace GallaTor.Common;

/// <summary>
/// The exception that is thrown when a rib is not valid.
/// </summary>
public class InvalidRibException : Exception
	{
	/// <summary>
	/// Initializes a new instance of the <see cref="InvalidRibException"/> class.
	/// </summary>
	/// <param name="numBanque">Rib Number_Bank.</param>
	/// <param name="numGuichet">Rib Number_Office.</param>
	/// <param name="numCompte">Rib Number_Account.</param>
	/// <param name="cle">Rib Key.</param>
	/// <param name="reason">Reason.</param>
	public InvalidRibException (string numBanque,
								string numGuichet,
								string numCompte,
								string cle,
								string reason)
		: base(CB_Common.InvalidRibException_Message.ToFormatInvariant(numBanque,
																	   numGuichet,
																	   numCompte,
																	   cle,
																	   reason))
		{
		// The message is formatted from the resource with five placeholders. The properties keep
		// the raw values so callers do not have to parse the message.
		NumeroBanque = numBanque;
		NumeroGuichet = numGuichet;
		NumeroCompte = numCompte;
		Cle = cle;
		MotifException = reason;
		}


	/// <summary>
	/// Gets the numBanque.
	/// </summary>
	public string? NumeroBanque { get; private set; }


	/// <summary>
	/// Gets the numGuichet.
	/// </summary>
	public string? NumeroGuichet { get; private set; }


	/// <summary>
	/// Gets the numCompte.
	/// </summary>
	public string? NumeroCompte { get; private set; }


	/// <summary>
	/// Gets the cle.
	/// </summary>
	public string? Cle { get; private set; }


	/// <summary>
	/// Gets the motifException.
	/// </summary>
	public string MotifException { get; private set; }
	}
