/*
 * Returns the SHA-256 digest of a file's full contents as hexadecimal text.
 */
using System;
using System.IO;
using System.Security.Cryptography;

namespace TorroTec
{
    public class FileHashing
    {
        public static string ComputeFileHash(string fileName)
        {
            using (FileStream inputStream = File.OpenRead(fileName))
            using (SHA256 sha256 = SHA256.Create())
            {
                // First, compute the hash value of the input file:
                byte[] hashValue = sha256.ComputeHash(inputStream);
                // BitConverter gives uppercase pairs joined by dashes, "AB-01-…"; removing them
                // leaves 64 hex characters.
                return BitConverter.ToString(hashValue).Replace("-", String.Empty);
            }
        }
    }
}
