/*
 * Encrypts and decrypts byte arrays with AES in CBC mode and PKCS7 padding, and makes random key
 * and IV bytes with the platform random generator. EncryptAes and DecryptAes accept only a 16-byte
 * key and, where given, a 16-byte IV, so keys for them come from GenerateAesKey(16) and IVs from
 * GenerateIvBytes() at its default length. Cryptographic failures come back as a
 * CryptographicException with a generic message and the original as inner exception.
 */
using System.IO;
using System.Security.Cryptography;

namespace SybeTia.CLib.Helpers
{
    public static class Cypher
    {

        public static byte[] EncryptAes(byte[] plainBytes, byte[] keyBytes, byte[] ivBytes)
        {
            // Parameter validation: 16-byte key (128-bit) and 16-byte IV
            if (plainBytes == null || plainBytes.Length == 0 ||
                keyBytes == null || keyBytes.Length != 16 ||
                ivBytes == null || ivBytes.Length != 16)
                throw new ArgumentException("Invalid arguments. plainBytes, keyBytes, and ivBytes must be valid arrays with appropriate lengths.");

            try
            {
                // Create an AES instance and initialize it
                using (Aes aes = Aes.Create())
                {
                    aes.Key = keyBytes;
                    // PKCS7 always adds padding, so ciphertext is the plaintext length rounded up
                    // to the next multiple of 16: 20 bytes become 32, and 16 bytes also become 32.
                    aes.Mode = CipherMode.CBC;
                    aes.Padding = PaddingMode.PKCS7;
                    aes.IV = ivBytes;

                    // Create encryptor
                    using (ICryptoTransform encryptor = aes.CreateEncryptor())
                    using (MemoryStream memoryStream = new MemoryStream())
                    {
                        // The inner using must end before ToArray, because disposing the
                        // CryptoStream writes the final padded block; read earlier, the last block
                        // would be missing.
                        using (CryptoStream cryptoStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write))
                        {
                            // Encrypt and write the data to the memory stream
                            cryptoStream.Write(plainBytes, 0, plainBytes.Length);
                        }

                        // Return encrypted bytes
                        return memoryStream.ToArray();
                    }
                }
            }
            catch (CryptographicException ex)
            {
                // Only CryptographicException is rewrapped; the ArgumentException from the checks
                // above is thrown before the try.
                throw new CryptographicException("Encryption failed. Please check your key and IV.", ex);
            }
        }

        /// <summary>
        /// keySize counts bytes, not bits; the case labels spell 16, 24 and 32 as bit sizes divided
        /// by eight, and any other value throws.
        /// </summary>
        public static byte[] GenerateAesKey(int keySize = 32)
        {

            switch (keySize)
            {
                case 128 / 8:
                case 192 / 8:
                case 256 / 8:
                    using (var rng = RandomNumberGenerator.Create())
                    {
                        var bytes = new byte[keySize];
                        rng.GetBytes(bytes);
                        return bytes;
                    }
                default:
                    throw new ArgumentOutOfRangeException(nameof(keySize), "keySize must be 16 (AES-128), 24 (AES-192), or 32 (AES-256) bytes.");
            }
        }

        /// <summary>
        /// ivLength is not checked; its default of 16 matches the IV length the two AES methods
        /// require.
        /// </summary>
        public static byte[] GenerateIvBytes(int ivLength = 16)
        {
            using var rng = System.Security.Cryptography.RandomNumberGenerator.Create();
            byte[] ivBytes = new byte[ivLength];
            rng.GetBytes(ivBytes);

            return ivBytes;

        }

        public static byte[] DecryptAes(byte[] cipherBytes, byte[] keyBytes, byte[]? ivBytes)
        {
            // Parameter validation: 16-byte key (128-bit) and, if given, 16-byte IV
            if (cipherBytes == null || cipherBytes.Length == 0 ||
                keyBytes == null || keyBytes.Length != 16 ||
                (ivBytes != null && ivBytes.Length != 16))
                throw new ArgumentException("Invalid arguments. cipherBytes, keyBytes, and ivBytes (if provided) must be valid arrays with appropriate lengths.");

            try
            {
                // Create an AES instance and initialize it
                using (Aes aes = Aes.Create())
                {
                    aes.Key = keyBytes;
                    aes.Mode = CipherMode.CBC;
                    aes.Padding = PaddingMode.PKCS7;

                    // Without an IV argument the decryptor uses whatever IV the Aes instance
                    // already holds.
                    if (ivBytes != null)
                    {
                        aes.IV = ivBytes;
                    }

                    // Create decryptor
                    using (ICryptoTransform decryptor = aes.CreateDecryptor())
                    {
                        // Decrypt and return bytes
                        return decryptor.TransformFinalBlock(cipherBytes, 0, cipherBytes.Length);
                    }
                }
            }
            catch (CryptographicException ex)
            {
                // TransformFinalBlock removes the PKCS7 padding; a wrong key or IV usually leaves
                // invalid padding, which throws and is rewrapped here.
                throw new CryptographicException("Decryption failed. Please check your key, IV (if used), and cipher bytes.", ex);
            }
        }
    }
}
