/*
 * Saves and loads objects of type T as XML files through XmlSerializer, in three pairs: plain;
 * encrypted as a string through Cryptographer with values from Constants; and encrypted by
 * streaming through an AES CryptoStream whose key comes from PasswordDeriveBytes. Each write
 * truncates an existing file or creates a new one, and uses the namespace of the first
 * XmlTypeAttribute on T as the default namespace. Every method catches and logs its own exceptions
 * with an empty Guid, so callers see none, and every load returns default(T) when the file is
 * missing or anything fails. A file has to be read with the load that matches the way it was
 * written.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Serialization;

using Pelvera.DocKIT.Core.Logging;
using Cryptographer = Pelvera.DocKIT.Core.Utilities.Cryptographer;

namespace Pelvera.Dockit.Planner.Core.Utilities
{
    /// <summary>
    /// XML serialization helper class
    /// </summary>
    /// <typeparam name="T">Type parameter of the serializable action</typeparam>
    public sealed class XmlSerializationManager<T>
    {
        /// <summary>
        /// Serialize the object to XML file
        /// </summary>
        /// <param name="serializableObject"></param>
        /// <param name="absoluteFilePath"></param>
        public static void Serialize(T serializableObject, string absoluteFilePath)
        {
            // Any failure below, such as an unwritable path or a type XmlSerializer cannot handle,
            // is logged and swallowed, so the caller cannot tell whether the file was written.
            try
            {
                XmlWriterSettings writerSettings = new XmlWriterSettings()
                {
                    Indent = true,
                    OmitXmlDeclaration = false,
                    Encoding = Encoding.UTF8,
                    NamespaceHandling = NamespaceHandling.OmitDuplicates
                };

                // File.Exists picks the mode: Truncate empties an existing file and CreateNew
                // makes a missing one. The file is emptied before serialization starts, so a
                // failure later leaves it empty or partly written.
                using (FileStream writerStream = new FileStream(absoluteFilePath, File.Exists(absoluteFilePath) ? FileMode.Truncate : FileMode.CreateNew))
                {
                    using (XmlWriter xmlWriter = XmlWriter.Create(writerStream, writerSettings))
                    {
                        // TypeDescriptor reads the attributes declared on T so that its XML type
                        // namespace can be reused for the document.
                        AttributeCollection attributeCollection = TypeDescriptor.GetAttributes(typeof(T));

                        XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();
                        // Only the first XmlTypeAttribute is used, mapped to the empty prefix so
                        // it becomes the default xmlns rather than a generated prefix; the break
                        // stops after one. If T has none, namespaces stays empty.
                        foreach (XmlTypeAttribute xmlTypeAttribute in attributeCollection.OfType<XmlTypeAttribute>())
                        {
                            namespaces.Add("", xmlTypeAttribute.Namespace);
                            break;
                        }

                        XmlSerializer serializer = new XmlSerializer(typeof(T));
                        // Serializing through xmlWriter applies the indenting, UTF-8 encoding, XML
                        // declaration and duplicate-namespace omission from writerSettings.
                        serializer.Serialize(xmlWriter, serializableObject, namespaces);

                        // Pushes buffered output into the file stream before the using blocks
                        // dispose it.
                        xmlWriter.Flush();
                        xmlWriter.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the path and the exception message are logged; no exception reaches the
                // caller.
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ClassName, Constants.SerializeFunctionName,
                    absoluteFilePath, ex.Message);
            }
        }

        /// <summary>
        /// Deserialize the XML to object
        /// </summary>
        /// <param name="absoluteFilePath"></param>
        /// <returns></returns>
        public static T Deserialize(string absoluteFilePath)
        {
            // Stays default(T), null for reference types, unless the file exists and deserializes.
            T deserializedObject = default(T);

            try
            {
                // A missing file is not treated as an error: nothing is logged and default(T) is
                // returned.
                if (File.Exists(absoluteFilePath))
                {
                    using (FileStream fileStream = new FileStream(absoluteFilePath, FileMode.Open, FileAccess.Read))
                    {
                        XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
                        // XmlSerializer throws InvalidOperationException for XML that does not
                        // match T; the catch below turns that into a log entry and a default
                        // result.
                        deserializedObject = (T)xmlSerializer.Deserialize(fileStream);
                        fileStream.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ClassName, Constants.DeserializeFunctionName,
                    absoluteFilePath, ex.Message);
            }

            return deserializedObject;
        }

        /// <summary>
        /// Serialize the object to XML file asynchronously
        /// </summary>
        /// <param name="serializableObject"></param>
        /// <param name="absoluteFilePath"></param>
        /// <returns></returns>
        public static Task SerializeAsync(T serializableObject, string absoluteFilePath)
        {
            // Runs Serialize on a thread-pool thread; since Serialize catches its own exceptions,
            // the task completes normally even when writing fails.
            return Task.Run(() => { Serialize(serializableObject, absoluteFilePath); });
        }

        /// <summary>
        /// Deserialize the XML to object asynchronously
        /// </summary>
        /// <param name="absoluteFilePath"></param>
        /// <returns></returns>
        public static Task<T> DeserializeAsync(string absoluteFilePath)
        {
            // Same pattern for reading: the task result is default(T) on a missing file or on any
            // failure.
            return Task.Run(() => { return Deserialize(absoluteFilePath); });
        }

        /// <summary>
        /// Serialize the object to XML file with encryption
        /// </summary>
        /// <param name="serializableObject"></param>
        /// <param name="absoluteFilePath"></param>
        public static void SerializeSecured(T serializableObject, string absoluteFilePath)
        {
            try
            {
                // Stays null if encryption returns nothing, in which case no file is opened or
                // changed.
                string encryptedData = null;
                // The XML is built in memory first because Cryptographer.AesEncrypt takes a string
                // rather than a stream.
                using (MemoryStream memoryStream = new MemoryStream())
                {
                    XmlWriterSettings writerSettings = new XmlWriterSettings()
                    {
                        Indent = true,
                        OmitXmlDeclaration = false,
                        Encoding = Encoding.UTF8,
                        NamespaceHandling = NamespaceHandling.OmitDuplicates
                    };

                    // Same writer settings and namespace handling as Serialize, so the plaintext
                    // is what Serialize would put on disk.
                    using (XmlWriter xmlWriter = XmlWriter.Create(memoryStream, writerSettings))
                    {
                        AttributeCollection attributeCollection = TypeDescriptor.GetAttributes(typeof(T));

                        XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();
                        foreach (XmlTypeAttribute xmlTypeAttribute in attributeCollection.OfType<XmlTypeAttribute>())
                        {
                            namespaces.Add("", xmlTypeAttribute.Namespace);
                            break;
                        }

                        XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
                        xmlSerializer.Serialize(xmlWriter, serializableObject, namespaces);

                        xmlWriter.Flush();
                        // Closing the writer flushes all XML into memoryStream before ToArray
                        // reads it below.
                        xmlWriter.Close();
                    }

                    // The bytes are decoded as UTF-8, the same encoding the writer was set to
                    // produce.
                    string content = Encoding.UTF8.GetString(memoryStream.ToArray());
                    // These arguments (the Constants values, 2 and 256) must equal those passed to
                    // AesDecrypt in DeserializeSecured, or the file cannot be read back.
                    encryptedData = Cryptographer.AesEncrypt(content, Constants.PasswordHash, Constants.SaltKey, 2, Constants.VIKey, 256);
                }

                if (encryptedData != null)
                {
                    // Reached only with ciphertext in hand; the target is then truncated or
                    // created as in Serialize.
                    using (FileStream writerStream = new FileStream(absoluteFilePath, File.Exists(absoluteFilePath) ? FileMode.Truncate : FileMode.CreateNew))
                    {
                        // StreamWriter writes the encrypted string as UTF-8 by default, which the
                        // default StreamReader in DeserializeSecured reads back.
                        using (StreamWriter streamWriter = new StreamWriter(writerStream))
                        {
                            streamWriter.Write(encryptedData);

                            streamWriter.Flush();
                            streamWriter.Close();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ClassName, Constants.SerializeEncryptedFunctionName,
                    absoluteFilePath, ex.Message);
            }
        }

        /// <summary>
        /// Deserialize the XML to object with decryption
        /// </summary>
        /// <param name="absoluteFilePath"></param>
        /// <returns></returns>
        public static T DeserializeSecured(string absoluteFilePath)
        {
            T deserializedObject = default(T);

            try
            {
                // As in Deserialize, a missing file yields default(T) with no log entry.
                if (File.Exists(absoluteFilePath))
                {
                    string dencryptedData = null;
                    using (FileStream fileStream = new FileStream(absoluteFilePath, FileMode.Open, FileAccess.Read))
                    {
                        using (StreamReader streamReader = new StreamReader(fileStream))
                        {
                            // The whole file is read as one string, since AesDecrypt takes the
                            // complete ciphertext text.
                            string encryptedContent = streamReader.ReadToEnd();
                            // Uses the same arguments as the AesEncrypt call in SerializeSecured;
                            // any change has to be made on both sides.
                            dencryptedData = Cryptographer.AesDecrypt(encryptedContent, Constants.PasswordHash, Constants.SaltKey, 2, Constants.VIKey, 256);

                            streamReader.Close();
                        }
                    }

                    // A null result from AesDecrypt leaves the default value in place.
                    if (dencryptedData != null)
                    {
                        // The decrypted text is encoded back to UTF-8 bytes so XmlSerializer can
                        // read it from a stream.
                        using (MemoryStream memoryStream = new MemoryStream(Encoding.UTF8.GetBytes(dencryptedData)))
                        {
                            XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
                            deserializedObject = (T)xmlSerializer.Deserialize(memoryStream);

                            memoryStream.Close();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ClassName, Constants.DeserializeEncryptedFunctionName,
                    absoluteFilePath, ex.Message);
            }

            return deserializedObject;
        }

        /// <summary>
        /// Serialize the object to XML file with encryption asynchronously
        /// </summary>
        /// <param name="serializableObject"></param>
        /// <param name="absoluteFilePath"></param>
        /// <returns></returns>
        public static Task SerializeEncryptedAsync(T serializableObject, string absoluteFilePath)
        {
            // Unlike SerializeSecured, this streams the XML straight through a CryptoStream into
            // the file instead of going through Cryptographer; its files are read back by
            // DeserializeEncryptedAsync.
            return Task.Run(() =>
            {
                try
                {
                    XmlWriterSettings writerSettings = new XmlWriterSettings()
                    {
                        Indent = true,
                        OmitXmlDeclaration = false,
                        Encoding = Encoding.UTF8,
                        NamespaceHandling = NamespaceHandling.OmitDuplicates
                    };

                    using (FileStream writerStream = new FileStream(absoluteFilePath, File.Exists(absoluteFilePath) ? FileMode.Truncate : FileMode.CreateNew))
                    {
                        string password = Constants.PasswordHash;
                        string salt = Constants.SaltKey;
                        string hash = Constants.HashAlgorithm;
                        // These six values must stay identical to those in
                        // DeserializeEncryptedAsync, because the key and IV are rebuilt from them
                        // on every call.
                        int iter = 2;
                        string vector = Constants.VIKey;
                        int keysize = 256;

                        // The IV is the ASCII bytes of Constants.VIKey; AES works on 16-byte
                        // blocks, so CreateEncryptor throws unless this is exactly 16 bytes.
                        byte[] initVectorBytes = Encoding.ASCII.GetBytes(vector);
                        byte[] saltValueBytes = Encoding.ASCII.GetBytes(salt);
                        // PasswordDeriveBytes stretches the password with the salt, the named hash
                        // and 2 iterations; keysize / 8 = 256 / 8 = 32 key bytes, which selects
                        // AES-256.
                        byte[] keyBytes = new PasswordDeriveBytes(password, saltValueBytes, hash, iter).GetBytes(keysize / 8);

                        var aesCryptoProvider = new AesCryptoServiceProvider();
                        // CBC is set explicitly and matched in the decryptor; with the provider's
                        // default PKCS7 padding the ciphertext length is a multiple of 16 bytes.
                        aesCryptoProvider.Mode = CipherMode.CBC;
                        ICryptoTransform encrptor = aesCryptoProvider.CreateEncryptor(keyBytes, initVectorBytes);

                        // The nesting matters: disposing cryptoStream writes the final padded
                        // block, and that must happen before the outer using disposes
                        // writerStream.
                        using (CryptoStream cryptoStream = new CryptoStream(writerStream, encrptor, CryptoStreamMode.Write))
                        {
                            // The writer's UTF-8 bytes pass through the encryptor, so plaintext
                            // XML never reaches the file.
                            using (XmlWriter xmlWriter = XmlWriter.Create(cryptoStream, writerSettings))
                            {
                                AttributeCollection attributeCollection = TypeDescriptor.GetAttributes(typeof(T));

                                XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();
                                foreach (XmlTypeAttribute xmlTypeAttribute in attributeCollection.OfType<XmlTypeAttribute>())
                                {
                                    namespaces.Add("", xmlTypeAttribute.Namespace);
                                    break;
                                }

                                XmlSerializer serializer = new XmlSerializer(typeof(T));
                                serializer.Serialize(xmlWriter, serializableObject, namespaces);

                                xmlWriter.Flush();
                                // Closing the writer flushes the XML into cryptoStream; the last
                                // padded block is added only when the cryptoStream using block
                                // ends.
                                xmlWriter.Close();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Errors are logged inside the task, so the returned Task does not fault
                    // because of them.
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ClassName, Constants.SerializeEncryptedAsyncFunctionName,
                        absoluteFilePath, ex.Message);
                }
            });
        }

        /// <summary>
        /// Deserialize the XML to object with decryption asynchronously
        /// </summary>
        /// <param name="absoluteFilePath"></param>
        /// <returns></returns>
        public static Task<T> DeserializeEncryptedAsync(string absoluteFilePath)
        {
            // Mirrors SerializeEncryptedAsync: the same constants rebuild the same key and IV, so
            // files written by that method decrypt here.
            return Task.Run(() =>
            {
                T dencryptedObject = default(T);

                try
                {
                    if (File.Exists(absoluteFilePath))
                    {
                        using (FileStream fileStream = new FileStream(absoluteFilePath, FileMode.Open, FileAccess.Read))
                        {
                            string password = Constants.PasswordHash;
                            string salt = Constants.SaltKey;
                            string hash = Constants.HashAlgorithm;
                            int iter = 2;
                            string vector = Constants.VIKey;
                            int keysize = 256;

                            byte[] initVectorBytes = Encoding.ASCII.GetBytes(vector);
                            byte[] saltValueBytes = Encoding.ASCII.GetBytes(salt);
                            byte[] keyBytes = new PasswordDeriveBytes(password, saltValueBytes, hash, iter).GetBytes(keysize / 8);

                            var aesCryptoProvider = new AesCryptoServiceProvider();
                            aesCryptoProvider.Mode = CipherMode.CBC;
                            // Same key, IV and CBC mode as the encryptor; a wrong key or damaged
                            // file typically shows up as a CryptographicException on padding,
                            // which is caught and logged.
                            ICryptoTransform decrptor = aesCryptoProvider.CreateDecryptor(keyBytes, initVectorBytes);

                            // Decryption happens as XmlSerializer reads, so the plaintext is never
                            // held as one string.
                            using (CryptoStream cryptoStream = new CryptoStream(fileStream, decrptor, CryptoStreamMode.Read))
                            {
                                XmlSerializer xmlSerializer = new XmlSerializer(typeof(T));
                                dencryptedObject = (T)xmlSerializer.Deserialize(cryptoStream);

                                cryptoStream.Close();
                            }

                            fileStream.Close();
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, Constants.ClassName, Constants.DeserializeEncryptedAsyncFunctionName,
                        absoluteFilePath, ex.Message);
                }

                // Returns default(T) when the file is missing or when decryption or
                // deserialization failed.
                return dencryptedObject;
            });
        }
    }
}
