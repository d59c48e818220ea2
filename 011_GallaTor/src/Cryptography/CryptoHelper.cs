/*
 * Encrypts text to an uppercase hex string and decrypts it back, using an AES key and IV built by
 * CBAes from one, two or three password parts. Each Encrypt overload pairs with the Decrypt
 * overload of the same arity, because CBAes fills missing parts with different fixed values, so
 * text encrypted with two parts must be decrypted with the same two parts. Key and IV depend only
 * on the passwords, so equal text and passwords give equal output.
 */
using System;
using System.IO;
using System.Security.Cryptography;

namespace GallaTor.Cryptography;

public sealed class CryptoHelper
{
    #region Chiffrement

    public static string Encrypt<T1>(string data, T1 pwd1)
    {
        byte[] result;

        using (Aes aesAlgo = CBAes.CreateAes(pwd1))
        {
            result = InternalEncryptAes(data, aesAlgo);
        }

        // Two hex characters per byte; PKCS7 pads up to the next 16-byte block, so 3 UTF-8 bytes
        // of text give 16 bytes and 32 characters, and 16 bytes give 32 bytes and 64 characters.
        return Convert.ToHexString(result);
    }

    public static string Encrypt<T1, T2>(string data, T1 pwd1, T2 pwd2)
    {
        byte[] result;

        using (Aes aesAlgo = CBAes.CreateAes(pwd1, pwd2))
        {
            result = InternalEncryptAes(data, aesAlgo);
        }

        //Retourner le résultat encodé en hexadécimal pour un affichage à l'utilisateur
        return Convert.ToHexString(result);
    }

    public static string Encrypt<T1, T2, T3>(string data, T1 pwd1, T2 pwd2, T3 pwd3)
    {
        byte[] result;

        using (Aes aesAlgo = CBAes.CreateAes(pwd1, pwd2, pwd3))
        {
            result = InternalEncryptAes(data, aesAlgo);
        }

        //Retourner le résultat encodé en hexadécimal pour un affichage à l'utilisateur
        return Convert.ToHexString(result);
    }
    #endregion

    #region Déchiffrement

    public static string Decrypt<T1>(string data, T1 pwd1)
    {
        string result = string.Empty;

        using (Aes aesAlgo = CBAes.CreateAes(pwd1))
        {
            result = InternalDecryptAes(data, aesAlgo);
        }

        return result;
    }

    public static string Decrypt<T1, T2>(string data, T1 pwd1, T2 pwd2)
    {
        string result = string.Empty;

        using (Aes aesAlgo = CBAes.CreateAes(pwd1, pwd2))
        {
            result = InternalDecryptAes(data, aesAlgo);
        }

        return result;
    }

    public static string Decrypt<T1, T2, T3>(string data, T1 pwd1, T2 pwd2, T3 pwd3)
    {
        string result = string.Empty;

        using (Aes aesAlgo = CBAes.CreateAes(pwd1, pwd2, pwd3))
        {
            result = InternalDecryptAes(data, aesAlgo);
        }

        return result;
    }
    #endregion

    #region Internal Implementations

    private static byte[] InternalEncryptAes(string data, Aes aesAlgorithm)
    {
        ICryptoTransform alg = aesAlgorithm.CreateEncryptor();

        using (MemoryStream msEncrypt = new())
        {
            using CryptoStream csEncrypt = new(msEncrypt, alg, CryptoStreamMode.Write);
            // Closing the writer closes the CryptoStream, which writes the final padded block, so
            // ToArray must come after this block or the last block is missing.
            using (StreamWriter swEncrypt = new(csEncrypt))
            {
                swEncrypt.Write(data);
            }
            return msEncrypt.ToArray();
        }
    }

    private static string InternalDecryptAes(string data, Aes aesAlgorithm)
    {
        // Throws FormatException on odd-length or non-hex input; a wrong password or altered data
        // usually fails the padding check with CryptographicException.
        byte[] hashArray = Convert.FromHexString(data);
        ICryptoTransform alg = aesAlgorithm.CreateDecryptor();

        // Decrypt the bytes
        string? plaintext = null;

        using (MemoryStream msDecrypt = new(hashArray))
        {
            using CryptoStream csDecrypt = new(msDecrypt, alg, CryptoStreamMode.Read);
            using StreamReader srDecrypt = new(csDecrypt);
            plaintext = srDecrypt.ReadToEnd();
        }

        return plaintext;
    }
    #endregion
}
