using System;
using System.Security.Cryptography;
using System.Text;

namespace GallaTor.Cryptography;

internal static class CBAes
{
    public static Aes CreateAes<T1>(T1 pwd1)
    {
        string anotherPwd2 = "<DEFAULT_PASSWORD_1>";
        string anotherPwd3 = "<DEFAULT_PASSWORD_2>";

        return CreateAes(pwd1, anotherPwd2, anotherPwd3);
    }

    public static Aes CreateAes<T1, T2>(T1 pwd1, T2 pwd2)
    {
        string anotherPwd3 = "<DEFAULT_PASSWORD_3>";

        return CreateAes(pwd1, pwd2, anotherPwd3);
    }

    public static Aes CreateAes<T1, T2, T3>(T1 pwd1, T2 pwd2, T3 pwd3)
    {
        ArgumentNullException.ThrowIfNull(pwd1);
        ArgumentNullException.ThrowIfNull(pwd2);
        ArgumentNullException.ThrowIfNull(pwd3);

        //Casser le mot de passe en byte[]
        string concatPwd = pwd1.ToString()! + pwd2.ToString()! + pwd3.ToString()!;
        byte[] concatPwdArray = SHA256.HashData(Encoding.UTF8.GetBytes(concatPwd));

        //Salage
        string salt = "CBAes";
        byte[] saltArray = SHA256.HashData(Encoding.UTF8.GetBytes(salt));

        //Instance de AES + vecteur d'initialisation
        Aes aesAlgo = Aes.Create();

        //L'utilisation de 8 octets de salage est démontré pour être convenable
        //http://www.di-mgt.com.au/cryptosalt.html
        byte[] salting =
        [
            saltArray[0],
            concatPwdArray[1],
            saltArray[2],
            concatPwdArray[3],
            saltArray[4],
            concatPwdArray[5],
            saltArray[6],
            concatPwdArray[7],
        ];

        //Paramètres
        aesAlgo.Padding = PaddingMode.PKCS7;
        aesAlgo.Mode = CipherMode.CBC;

        //On donne des bornes differentes aux deux méthodes d'itérations pour augmenter l'entropie
        aesAlgo.Key = Rfc2898DeriveBytes.Pbkdf2(concatPwdArray, // passwprd,
            salting,
            1712,
            HashAlgorithmName.SHA256,
            32);

        aesAlgo.IV = Rfc2898DeriveBytes.Pbkdf2(saltArray, // salt,
            salting,
            1977,
            HashAlgorithmName.SHA256,
            16 /*Bytes in aes.BlockSize*/);

        //voilà
        return aesAlgo;
    }
}
