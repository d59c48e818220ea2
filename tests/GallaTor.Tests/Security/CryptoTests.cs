/*
 * CryptoHelper round-trips text with the same password and number, and throws a
 * CryptographicException under another password. PasswordHelper, built with SHA-256, 32 and 1000,
 * verifies a hash only for the exact, case-sensitive password with the same salt, whether the salt
 * is a Guid or generated bytes.
 */
using System.Security.Cryptography;
using GallaTor.Cryptography;
using GallaTor.Security;
using Xunit;

namespace GallaTor.Tests.Security;

public class CryptoTests
{
    [Fact]
    public void AesEncryptedTextDecryptsWithTheSamePasswords()
    {
        string secret = CryptoHelper.Encrypt("mot de passe du serveur", "clé", 42);
        Assert.NotEqual("mot de passe du serveur", secret);
        Assert.Equal("mot de passe du serveur", CryptoHelper.Decrypt(secret, "clé", 42));
        Assert.ThrowsAny<CryptographicException>(() => CryptoHelper.Decrypt(secret, "autre", 42));
    }

    [Fact]
    public void Pbkdf2HashVerifiesOnlyTheRightPassword()
    {
        var helper = new PasswordHelper(HashAlgorithmName.SHA256, 32, 1000);
        Guid salt = Guid.NewGuid();
        string hash = helper.HashPassword("Secret!1", salt);
        Assert.True(helper.VerifyPassword("Secret!1", hash, salt));
        Assert.False(helper.VerifyPassword("secret!1", hash, salt));

        string hash2 = helper.HashPassword("Secret!1", out byte[] randomSalt);
        Assert.True(helper.VerifyPassword("Secret!1", hash2, randomSalt));
    }
}
