using System;
using System.Diagnostics;

namespace GallaTor.Hosting;

/// <summary>
/// Cette exception représente une exception produite lors de l'initialisation de l'application.
/// </summary>
public sealed class ApplicationInitException : ApplicationException
{
    /// <summary>
    /// The constructor is private so the exception is only raised through the Throw methods, which
    /// keeps their StackTraceHidden frames out of traces.
    /// </summary>
    private ApplicationInitException(string message, Exception innerException)
        : base(message, innerException)
    {

    }

    /// <summary>
    /// Génère l'exception.
    /// </summary>
    /// <param name="message">Message de l'exception.</param>
    // For the exception to be seen as much as possible as originating from user code
    // and to produce stack traces that are more useful, we decorate the initialization methods with this attribute.
    // https://github.com/dotnet/aspnetcore/blob/457dfdb9111b84b58c9d0dbeae373cd4f7300f95/src/Hosting/Hosting/src/Internal/HostingStartupExceptions.cs
    [StackTraceHidden]
    public static void Throw(string message)
    {
        // The null inner exception is passed to the base constructor as is.
        throw new ApplicationInitException(message, null);
    }

    /// <summary>
    /// Génère l'exception.
    /// </summary>
    /// <param name="message">Message de l'exception.</param>
    /// <param name="innerException">Exception à l'origine de l'erreur.</param>
    // For the exception to be seen as much as possible as originating from user code
    // and to produce stack traces that are more useful, we decorate the initialization methods with this attribute.
    // https://github.com/dotnet/aspnetcore/blob/457dfdb9111b84b58c9d0dbeae373cd4f7300f95/src/Hosting/Hosting/src/Internal/HostingStartupExceptions.cs
    [StackTraceHidden]
    public static void Throw(string message, Exception innerException)
    {
        throw new ApplicationInitException(message, innerException);
    }

    /// <summary>
    /// Génère l'exception.
    /// </summary>
    /// <param name="runtimeError">Erreur survenue pendant l'initialisation.</param>
    /// <param name="phase">Phase de l'initialisation dans laquelle l'erreur s'est produite.</param>
    // For the exception to be seen as much as possible as originating from user code
    // and to produce stack traces that are more useful, we decorate the initialization methods with this attribute.
    // https://github.com/dotnet/aspnetcore/blob/457dfdb9111b84b58c9d0dbeae373cd4f7300f95/src/Hosting/Hosting/src/Internal/HostingStartupExceptions.cs
    [StackTraceHidden]
    public static void Throw(RuntimeError runtimeError, string phase)
    {
        // The phase and the detailed message of the error are put into the exception text because
        // the RuntimeError itself is not attached as an inner exception.
        var message = "Une erreur s'est produite à l'initialisation du programme dans la phase '" +
            phase + "'.\n\n" + runtimeError.DetailledMessage;
        throw new ApplicationInitException(message, null);
    }
}
