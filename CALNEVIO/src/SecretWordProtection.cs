/*
 * Encrypts a secret word with AES and decrypts it again, both under one key built once when the
 * type loads. Encryption stores the provider's IV and the cipher text as two Base64 parts joined
 * by the separator; decryption splits them and rebuilds the provider with that IV and the same
 * key. Key, padding and text encoding must match on both sides, or values stored earlier no longer
 * decrypt.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Linq;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace CALNEVIO
{
    static class SecretWordProtection
    {
        // this character should not be part of Base64 encoded string, as it is used to split the result and separate it...
        const char CipherTextSeparator = '|';

        internal static string EncryptSecretWord(string secretWord)
        {
            if (String.IsNullOrEmpty(secretWord))
                throw new ArgumentException(TorroTec.TorroTec_Resources.Resources.InvalidData);

            // A new provider gets a random IV, so encrypting the same word twice gives two
            // different results; both still decrypt, since the IV travels with the cipher text.
            using (var aesAlgorithm = new AesCryptoServiceProvider() { KeySize = KeySize, Key = SecretWordEncryptionKey, Padding = PaddingMode.PKCS7 })
            {
                byte[] cipherText;
                var encryptor = aesAlgorithm.CreateEncryptor(aesAlgorithm.Key, aesAlgorithm.IV);
                using (var memoryStream = new MemoryStream())
                {
                    using (var cryptoStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write))
                    {
                        using (var streamWriter = new StreamWriter(cryptoStream))
                        {
                            streamWriter.Write(secretWord);
                        }
                        // The bytes are read only after the writer, and with it the crypto stream,
                        // has been disposed, because that disposal writes the final PKCS7-padded
                        // block; reading earlier would lose it.
                        cipherText = memoryStream.ToArray();
                    }
                }
                return string.Join(CipherTextSeparator.ToString(), Convert.ToBase64String(aesAlgorithm.IV), Convert.ToBase64String(cipherText));
            }
        }

        internal static string DecryptSecretWord(string ivAndcipherText)
        {
            if (String.IsNullOrEmpty(ivAndcipherText))
                throw new ArgumentException(TorroTec.TorroTec_Resources.Resources.InvalidData);

            var v = ivAndcipherText.Split(CipherTextSeparator);
            // Base64 never contains the separator, so a well-formed value splits into exactly two
            // non-empty parts, while "a|b|c" or "|b" is rejected here. Bad Base64 later throws
            // FormatException, and a wrong key or damaged bytes usually fail the padding check.
            if (v.Count() != 2 || v.Any(s => string.IsNullOrEmpty(s)))
                throw new ArgumentException(TorroTec.TorroTec_Resources.Resources.InvalidData);

            using (var aesAlgorithm = new AesCryptoServiceProvider() { KeySize = KeySize, IV = Convert.FromBase64String(v[0]), Key = SecretWordEncryptionKey, Padding = PaddingMode.PKCS7 })
            {
                var decryptor = aesAlgorithm.CreateDecryptor(aesAlgorithm.Key, aesAlgorithm.IV);
                var cipher = Convert.FromBase64String(v[1]);
                using (var memoryStream = new MemoryStream(cipher))
                {
                    using (var cryptoStream = new CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read))
                    {
                        using (var streamReader = new StreamReader(cryptoStream))
                        {
                            return streamReader.ReadToEnd();
                        }
                    }
                }
            }
        }

        const int KeySize = 256;

        static byte[] SecretWordEncryptionKey { get; set; } = Encoding.UTF8.GetBytes(modDatabaseTools.HashString(new string("KEY-MATERIAL-PLACEHOLDER".ToUpperInvariant().Reverse().ToArray()), 32, 1, new string("SALT-PLACEHOLDER".ToUpperInvariant().Reverse().ToArray()))).ToArray();
    }
}
