/*
 * Produces short salted SHA-256 codes from strings, as decimal digits or hex, of a fixed length
 * and optionally wrapped in underscores. The constructor fixes the salt bytes per instance and
 * they are prepended to each input, so the same salt and input give the same code. Disposing the
 * instance disposes the hasher.
 */
using System;
using System.Security.Cryptography;
using System.Text;

namespace TorroTec
{
    public class Hashing : IDisposable
    {
        public static string DefaultSaltString { get; private set; } = "DEFAULT_SALT_PLACEHOLDER";

        private readonly string _userProvidedSaltString;
        public string UserProvidedSaltString => _userProvidedSaltString;

        private readonly SHA256Managed _hasher = new SHA256Managed();
        private readonly byte[] _salt = new byte[33];
        private const int DefaultOutputLength = 10;

        /// <summary>
        /// The salt is the UTF-16 bytes of the given string followed by DefaultSaltString, or
        /// DefaultSaltString twice when none is given.
        /// </summary>
        public Hashing(string saltString)
        {
            if (string.IsNullOrEmpty(saltString))
            {
                _userProvidedSaltString = string.Empty;
                _salt = Encoding.Unicode.GetBytes(DefaultSaltString + DefaultSaltString);
                return;
            }

            _userProvidedSaltString = saltString;
            _salt = Encoding.Unicode.GetBytes(saltString + DefaultSaltString);
        }

        public string HashString(string input, int outputLength = DefaultOutputLength, char paddingCharacter = '0',
            bool includeUnderscores = true, bool hexadecimalOutput = false)
        {
            if (outputLength < 1)
                throw new ArgumentException($"Invalid output length: '{outputLength}'");

            StringBuilder output = new StringBuilder();

            byte[] unicodeInput = Encoding.Unicode.GetBytes(input);

            byte[] saltedInput = new byte[_salt.Length + unicodeInput.Length];
            new ReadOnlySpan<byte>(_salt).CopyTo(new Span<byte>(saltedInput, 0, _salt.Length));
            new ReadOnlySpan<byte>(unicodeInput).CopyTo(new Span<byte>(saltedInput, _salt.Length, unicodeInput.Length));
            byte[] unicodeHash = _hasher.ComputeHash(saltedInput);

            // A SHA-256 hash has 32 bytes. Decimal mode takes one digit per byte (byte % 10). Hex
            // takes two characters per byte, so an odd length overshoots by one and the Substring
            // below keeps the last outputLength characters. Lengths beyond the available
            // characters are left-padded with paddingCharacter.
            for (int byteOfHashToAppend = 0; byteOfHashToAppend <= Math.Min(outputLength, unicodeHash.Length) - 1; byteOfHashToAppend++)
            {
                if (hexadecimalOutput)
                {
                    output.Append($"{unicodeHash[byteOfHashToAppend]:X2}");
                }
                else
                {
                    output.Append($"{Convert.ToUInt16(unicodeHash[byteOfHashToAppend]) % 10}");
                }
                if (output.Length >= outputLength)
                    break;
            }

            // For example, length 10 with digits 3817402956 and underscores: Remove keeps the
            // first 8, giving _38174029_, still 10 characters.
            string hashString = output.ToString().PadLeft(outputLength, paddingCharacter);
            hashString = hashString.Substring(hashString.Length - outputLength);

            // Length 1 leaves no room for the two underscores, so it is returned without them.
            if (includeUnderscores && outputLength >= 2)
                return $"_{hashString.Remove(startIndex: outputLength - 2)}_";
            else
                return hashString;
        }

        private bool _disposedValue;
        protected virtual void Dispose(bool disposing)
        {
            if (!_disposedValue)
            {
                if (disposing)
                {
                    _hasher?.Dispose();
                }
            }
            _disposedValue = true;
        }

        public void Dispose()
        {
            Dispose(disposing: true);
            GC.SuppressFinalize(obj: this);
        }
    }
}
