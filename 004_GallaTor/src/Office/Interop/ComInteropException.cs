using System;

namespace GallaTor.Office.Interop;

/// <summary>Erreur lors d'un échange avec une application Office (Word, Excel)</summary>
[Serializable]
public sealed class ComInteropException : Exception
{
    /// <summary>Constructeur</summary>
    /// <param name="message">Message de l'erreur</param>
    public ComInteropException(string message) : base(message)
    {
    }

    /// <summary>Constructeur</summary>
    /// <param name="message">Message de l'erreur</param>
    /// <param name="innerException">Erreur d'origine (COMException, ComInteropException)</param>
    public ComInteropException(string message, Exception innerException) : base(message, innerException)
    {
    }
}
