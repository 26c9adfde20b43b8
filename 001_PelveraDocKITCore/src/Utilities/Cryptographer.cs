/*
 * Parses comma-separated "name:value" strings into job run id, IV, key and content parts, and runs
 * AES-CBC encryption and decryption over strings and files. SplitStringToGetJobContent splits on
 * commas and hands the parts to GetIVorContentValue, which returns them in a dictionary.
 * GetIVorContentValueAsync stores the same parts in the public fields instead, and the
 * out-parameter overload also picks up a content key and reports whether IV and content were both
 * found. AesEncrypt and AesDecrypt derive their key from a passphrase and salt with PBKDF2 and
 * read the IV as ASCII text. Decrypt and DecryptFileAsync take a raw key and a base64 IV.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Threading.Tasks;
using System.IO;
using Pelvera.DocKIT.UX.View;
using Pelvera.DocKIT.Core.Logging;

namespace Pelvera.DocKIT.Core.Utilities
{
    public class Cryptographer
    {
        /// <summary>
        /// Filled only by GetIVorContentValueAsync, which resets all three fields on each call, so
        /// a part missing from the input stays empty rather than keeping an earlier value.
        /// </summary>
        public string _jobId = string.Empty;
        public string IV = string.Empty;
        public string Content = string.Empty;

        // Method to split the input string based on a delimiter
        public async Task<Dictionary<string, string>> SplitStringToGetJobContent(string encryptedValue)
        {
            // Empty segments are dropped, so "a,,b" yields two entries.
            var content = await StringSplit(encryptedValue, ',');

            var ivOrContent = await GetIVorContentValue(content);

            return ivOrContent;
        }

        // Method to perform AES encryption
        public static string AesEncrypt(string plainText, string passPhrase, string saltValue, int passwordIterations, string initVector, int keySize)
        {
            // Convert strings into byte arrays.
            // Salt string to bytes and initialization vector (initVector) to bytes
            byte[] initVectorBytes = Encoding.ASCII.GetBytes(initVector);
            byte[] saltValueBytes = Encoding.ASCII.GetBytes(saltValue);

            // Convert the plainText string into a byte array.
            byte[] plainTextBytes = Encoding.UTF8.GetBytes(plainText);

            // Derive the encryption key from the passPhrase and salt using Rfc2898DeriveBytes
            // which uses PBKDF2 (Password-Based Key Derivation Function 2)
            Rfc2898DeriveBytes password = new Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations);
            // The key length in bits is turned into bytes, e.g. keySize 256 asks PBKDF2 for 32
            // bytes, an AES-256 key. The same passphrase, salt and iteration count always give the
            // same key, which is what lets AesDecrypt reverse this.
            byte[] keyBytes = password.GetBytes(keySize / 8);

            // Create an encryptor

            AesCryptoServiceProvider symmetricKey = new AesCryptoServiceProvider();
            symmetricKey.Mode = CipherMode.CBC;
            // AES needs a 16-byte IV, so initVector must be 16 ASCII characters.
            ICryptoTransform encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes);

            // Create a MemoryStream for the encrypted output
            MemoryStream memoryStream = new MemoryStream();
            CryptoStream cryptoStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write);

            // Start the encryption
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length);
            // Writes the last block with padding (PKCS7 by default), so 20 bytes of plain text
            // become 32 bytes of cipher text. ToArray is called only after this so that block is
            // included.
            cryptoStream.FlushFinalBlock();

            byte[] cipherTextBytes = memoryStream.ToArray();

            // Close both streams

            memoryStream.Close();
            cryptoStream.Close();

            // Convert encrypted data into a base64-encoded string
            return Convert.ToBase64String(cipherTextBytes);
        }

        // Method to perform AES decryption

        public static string AesDecrypt(string cipherText, string passPhrase, string saltValue, int passwordIterations, string initVector, int keySize)
        {
            // Convert strings defining encryption key characteristics into byte arrays
            byte[] initVectorBytes = Encoding.ASCII.GetBytes(initVector);
            byte[] saltValueBytes = Encoding.ASCII.GetBytes(saltValue);

            // Convert base64-encoded cipher text into a byte array
            byte[] cipherTextBytes = Convert.FromBase64String(cipherText);

            Rfc2898DeriveBytes password = new Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations);
            // The parameters must match those passed to AesEncrypt, or the key or IV differs and
            // the read fails or yields other bytes.
            byte[] keyBytes = password.GetBytes(keySize / 8);

            // Create Decryptor

            AesCryptoServiceProvider symmetricKey = new AesCryptoServiceProvider();
            symmetricKey.Mode = CipherMode.CBC;

            ICryptoTransform decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes);

            MemoryStream memoryStream = new MemoryStream(cipherTextBytes);

            CryptoStream cryptoStream = new CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read);

            byte[] plainTextBytes = new byte[cipherTextBytes.Length - 1];

            int decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length);

            // Close the below steams after performing decryption

            memoryStream.Close();
            cryptoStream.Close();

            // Only the bytes the read reported are decoded, so unused buffer space never reaches
            // the string.
            return Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount);
        }


        Task<string[]> StringSplit(string context, char splitValue)
        {
            // Wraps the synchronous split in an already completed task, so awaiting it does no
            // asynchronous work.
            return Task.FromResult(context.Split(new char[] { splitValue }, StringSplitOptions.RemoveEmptyEntries));
        }

        string[] StringSplitSync(string context, char splitvalue)
        {
            return context.Split(new char[] { splitvalue }, StringSplitOptions.RemoveEmptyEntries);
        }

        public async Task<Dictionary<string, string>> GetIVorContentValue(string[] value)
        {
            Dictionary<string, string> encryptValue = new Dictionary<string, string>();

            foreach (var item in value)
            {
                // Tests run in this order and the first match wins, so an entry containing more
                // than one name is stored under the earliest one.
                if (item.Contains(AppConstants.JobRunID))
                {
                    string[] context = await StringSplit(item, ':');
                    // The value is the last colon segment: "name:abc" gives "abc", "name:a:b"
                    // gives "b", and "name:" gives "name" because the empty segment is dropped.
                    encryptValue.Add(AppConstants.JobRunID, context.LastOrDefault());
                    continue;
                }

                if (item.Contains(AppConstants.IV))
                {
                    string[] context = await StringSplit(item, ':');
                    // Dictionary.Add throws an ArgumentException if a second entry matches the
                    // same name.
                    encryptValue.Add(AppConstants.IV, context.LastOrDefault());
                    continue;
                }

                if (item.Contains(AppConstants.Content))
                {
                    string[] context = await StringSplit(item, ':');
                    encryptValue.Add(AppConstants.Content, context.LastOrDefault());
                    continue;
                }
            }

            return encryptValue;
        }

        public async Task GetIVorContentValueAsync(string encryptedValue)
        {
            var content = await StringSplit(encryptedValue, ',');

            _jobId = string.Empty;
            IV = string.Empty;
            Content = string.Empty;

            foreach (var item in content)
            {
                
                // Unlike the other overloads, the name test below looks only at the text before
                // the first colon, so a value that happens to contain a name does not change how
                // the entry is classified.
                var values = await StringSplit(item, ':');

                var valueArray = values.ToArray();
               
                if (valueArray.FirstOrDefault().Contains(AppConstants.JobRunID))
                {
                    // A later entry with the same name overwrites an earlier one here instead of
                    // throwing.
                    _jobId = valueArray.LastOrDefault();
                }
                else if (valueArray.FirstOrDefault().Contains(AppConstants.IV))
                {
                    IV = valueArray.LastOrDefault();
                }
                else if (valueArray.FirstOrDefault().Contains(AppConstants.Content))
                {
                    Content = valueArray.LastOrDefault();
                }
            }

        }

        public bool GetIVorContentValue(IEnumerable<string> content, out string Key, out string IV, out string Content)
        {
            bool output = false;
            IV = string.Empty;
            Content = string.Empty;
            Key = string.Empty;
            foreach (var item in content)
            {
                // ContentKey is tested before Content and fills Key; a later matching entry
                // overwrites an earlier one.
                if (item.Contains(AppConstants.ContentKey))
                {
                    string[] context = StringSplitSync(item, ':');
                    Key = context.LastOrDefault();
                    continue;
                }

                if (item.Contains(AppConstants.IV))
                {
                    string[] context = StringSplitSync(item, ':');
                    IV = context.LastOrDefault();
                    continue;
                }

                if (item.Contains(AppConstants.Content))
                {
                    string[] context = StringSplitSync(item, ':');
                    Content = context.LastOrDefault();
                    continue;
                }
            }

            // Key is not required for success, so callers must check it themselves when they need
            // it.
            if (!string.IsNullOrWhiteSpace(IV) && !string.IsNullOrWhiteSpace(Content))
            {
                output = true;
            }

            return output;
        }

        public async Task<string> Decrypt(byte[] key, string initVector, string encryptedText)
        {
            string plaintext = String.Empty;

            // Both the IV and the cipher text arrive base64-encoded; invalid base64 throws a
            // FormatException out of this method.
            byte[] iv = Convert.FromBase64String(initVector);
            byte[] cipherText = Convert.FromBase64String(encryptedText);

            using var aes = new AesCryptoServiceProvider();

            aes.KeySize = 256;
            aes.Mode = CipherMode.CBC;
            // The key must be 16, 24 or 32 bytes; any other length makes this assignment throw.
            aes.Key = key;
            aes.IV = iv;
            aes.Padding = PaddingMode.PKCS7;

            var decryptor = aes.CreateDecryptor(aes.Key, aes.IV);


            using var ms = new MemoryStream(cipherText);


            using var cs = new CryptoStream(ms, decryptor, CryptoStreamMode.Read);


            using var sr = new StreamReader(cs);

            // The stream reader decodes the decrypted bytes as text, UTF-8 unless a byte order
            // mark says otherwise, and the PKCS7 padding is removed before the text is produced.
            plaintext = await sr.ReadToEndAsync();

            return plaintext;
        }

        public async Task<bool> DecryptFileAsync(string sourcePath, string destinationPath, string initVector, byte[] encryptionKey)
        {
            try
            {
                byte[] iv = Convert.FromBase64String(initVector);

                using var aes = new AesCryptoServiceProvider();
                aes.Mode = CipherMode.CBC;
                aes.Key = encryptionKey;
                aes.IV = iv;

                var decryptor = aes.CreateDecryptor(aes.Key, aes.IV);


                // The source opens read-only but lets other handles keep reading and writing it.
                using var sourceFileStream = File.Open(sourcePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);


                // FileMode.Create overwrites any existing destination file, and FileShare.None
                // keeps other handles out until it is closed.
                using var destinationFileStream = File.Open(destinationPath, FileMode.Create, FileAccess.Write, FileShare.None);


                using var cs = new CryptoStream(destinationFileStream, decryptor, CryptoStreamMode.Write);

                // Cipher text is read from the source and written through the decrypting stream,
                // so plain text is what lands in the destination.
                await sourceFileStream.CopyToAsync(cs);

                await sourceFileStream.FlushAsync();

                // Decrypts and writes the final block and removes its padding; without it the last
                // bytes of the file would not be written before true is returned.
                cs.FlushFinalBlock();

                return true;

            }
            catch (Exception ex)
            {
                // Any failure (bad base64, key size, file access, or padding) is logged with the
                // exception message, and the method returns false instead of throwing.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, AppConstants.FileEncryptionError, LogCategory.Application,
                    new string[] { ex.Message });
            }
            return false;
        }
    }
}
