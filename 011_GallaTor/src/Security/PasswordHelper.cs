/*
 * Derives PBKDF2 hashes of passwords as uppercase hex strings, using a fixed algorithm, output
 * size and iteration count, and checks a password against a stored hash. Hash and verify overloads
 * must be paired by salt form (Guid, string or generated bytes), since each form turns the salt
 * into bytes differently.
 */
using System.Security.Cryptography;
using System.Text;

namespace GallaTor.Security;

/// <summary>
///     Implementation of PBKDF2 (RFC 2898), using the configured hash algorithm.
/// </summary>
public class PasswordHelper
{
    private readonly HashAlgorithmName _hashAlgorithm;
    private readonly int _iterations;
    private readonly int _keySize;

    public PasswordHelper(HashAlgorithmName hashAlgorithm, int keySize, int iterations)
    {
        this._hashAlgorithm = hashAlgorithm;
        this._keySize = keySize;
        this._iterations = iterations;
    }

    /// <summary>
    /// The Guid becomes its default text form, which is then UTF-8 encoded; the Guid overload of
    /// VerifyPassword repeats this, so both sides produce the same bytes.
    /// </summary>
    public string HashPassword(string password, Guid salt) => this.HashPassword(password, salt.ToString());

    public string HashPassword(string password, string salt)
    {
        byte[] hash = Rfc2898DeriveBytes.Pbkdf2(
            Encoding.UTF8.GetBytes(password),
            Encoding.UTF8.GetBytes(salt),
            this._iterations,
            this._hashAlgorithm,
            this._keySize);

        // Hex doubles the length: a keySize of 32 gives a 64-character string.
        return Convert.ToHexString(hash);
    }

    public string HashPassword(string password, out byte[] salt)
    {
        // The random salt is as long as the derived key. The caller must store it and pass it to
        // the byte-array VerifyPassword.
        salt = RandomNumberGenerator.GetBytes(this._keySize);
        byte[] hash = Rfc2898DeriveBytes.Pbkdf2(
            Encoding.UTF8.GetBytes(password),
            salt,
            this._iterations,
            this._hashAlgorithm,
            this._keySize);

        return Convert.ToHexString(hash);
    }

    public bool VerifyPassword(string password, string hash, Guid salt) =>
        this.VerifyPassword(password, hash, salt.ToString());

    public bool VerifyPassword(string password, string hash, string salt) =>
        this.VerifyPassword(password, hash, Encoding.UTF8.GetBytes(salt));

    public bool VerifyPassword(string password, string hash, byte[] salt)
    {
        byte[] hashToCompare = Rfc2898DeriveBytes.Pbkdf2(
            password,
            salt,
            this._iterations,
            this._hashAlgorithm,
            this._keySize);

        // FromHexString throws FormatException on a malformed stored hash. FixedTimeEquals returns
        // false when lengths differ, and its running time does not depend on where the bytes
        // differ.
        return CryptographicOperations.FixedTimeEquals(hashToCompare, Convert.FromHexString(hash));
    }
}
