// Stand-in: the static throw helpers of .NET 6+/8+ exceptions, which net48 and Mono lack (C# 14 static extension members).
using System.Runtime.CompilerServices;

namespace System;

public static class ArgumentExceptionExtensions
{
    extension(ArgumentNullException)
    {
        // Unlike .NET's ThrowIfNull, this lacks the [NotNull] mark, so nullable analysis still
        // treats the argument as maybe null after the call.
        public static void ThrowIfNull(object argument, [CallerArgumentExpression(nameof(argument))] string paramName = null)
        {
            if (argument is null)
                throw new ArgumentNullException(paramName);
        }
    }

    extension(ArgumentException)
    {
        public static void ThrowIfNullOrWhiteSpace(string argument, [CallerArgumentExpression(nameof(argument))] string paramName = null)
        {
            ArgumentNullException.ThrowIfNull(argument, paramName);
            if (string.IsNullOrWhiteSpace(argument))
                throw new ArgumentException("The value cannot be an empty string or composed entirely of whitespace.", paramName);
        }
    }
}
