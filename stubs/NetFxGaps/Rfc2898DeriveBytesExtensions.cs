// Stand-in: the one-shot Rfc2898DeriveBytes.Pbkdf2 of .NET 6+, which net48 and Mono lack. PBKDF2 (RFC 8018) over HMAC.
using System.Security.Cryptography;
using System.Text;

namespace System.Security.Cryptography;

public static class Rfc2898DeriveBytesExtensions
{
    extension(Rfc2898DeriveBytes)
    {
        public static byte[] Pbkdf2(string password, byte[] salt, int iterations, HashAlgorithmName hashAlgorithm, int outputLength) =>
            Pbkdf2(Encoding.UTF8.GetBytes(password), salt, iterations, hashAlgorithm, outputLength);

        public static byte[] Pbkdf2(byte[] password, byte[] salt, int iterations, HashAlgorithmName hashAlgorithm, int outputLength)
        {
            if (iterations <= 0)
                throw new ArgumentOutOfRangeException(nameof(iterations));
            if (outputLength <= 0)
                throw new ArgumentOutOfRangeException(nameof(outputLength));

            using HMAC hmac = CreateHmac(hashAlgorithm, password);
            int hashLength = hmac.HashSize / 8;
            byte[] result = new byte[outputLength];
            // salt is not checked for null, so a null salt fails here with NullReferenceException,
            // where Rfc2898DeriveBytes.Pbkdf2 throws ArgumentNullException.
            byte[] block = new byte[salt.Length + 4];
            Buffer.BlockCopy(salt, 0, block, 0, salt.Length);

            for (int blockIndex = 1, offset = 0; offset < outputLength; blockIndex++, offset += hashLength)
            {
                block[salt.Length] = (byte)(blockIndex >> 24);
                block[salt.Length + 1] = (byte)(blockIndex >> 16);
                block[salt.Length + 2] = (byte)(blockIndex >> 8);
                block[salt.Length + 3] = (byte)blockIndex;

                byte[] u = hmac.ComputeHash(block);
                byte[] t = (byte[])u.Clone();
                for (int i = 1; i < iterations; i++)
                {
                    u = hmac.ComputeHash(u);
                    for (int j = 0; j < t.Length; j++)
                        t[j] ^= u[j];
                }

                Buffer.BlockCopy(t, 0, result, offset, Math.Min(hashLength, outputLength - offset));
            }

            return result;
        }
    }

    private static HMAC CreateHmac(HashAlgorithmName hashAlgorithm, byte[] key)
    {
        if (hashAlgorithm == HashAlgorithmName.SHA1) return new HMACSHA1(key);
        if (hashAlgorithm == HashAlgorithmName.SHA256) return new HMACSHA256(key);
        if (hashAlgorithm == HashAlgorithmName.SHA384) return new HMACSHA384(key);
        if (hashAlgorithm == HashAlgorithmName.SHA512) return new HMACSHA512(key);
        // A HashAlgorithmName with a null or empty name also ends here as CryptographicException,
        // where Pbkdf2 throws ArgumentException.
        throw new CryptographicException("Unknown hash algorithm: " + hashAlgorithm.Name);
    }
}
