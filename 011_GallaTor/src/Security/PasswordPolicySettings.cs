using GallaTor.Hosting;

namespace GallaTor.Security;

/// <summary>
///     Defines settings related to the password policy applied when creating an account or updating a password.
/// </summary>
public sealed class PasswordPolicySettings : IApplicationSettings
{
    /// <summary>
    ///     The minimum number of character a password should contain.
    /// </summary>
    public int MinimumLength { get; set; }

    /// <summary>
    ///     True if the password should contain at least one digit, False otherwise.
    /// </summary>
    public bool NeedsDigit { get; set; }

    /// <summary>
    ///     True if the password should contain at least one lower case letter, False otherwise.
    /// </summary>
    public bool NeedsLowerLetter { get; set; }

    /// <summary>
    ///     True if the password should contain at least one upper case letter, False otherwise.
    /// </summary>
    public bool NeedsUpperLetter { get; set; }

    /// <summary>
    ///     True if the password should contain at least non-alphanumerical character, False otherwise.
    /// </summary>
    public bool NeedsSpecialCharacter { get; set; }
}
