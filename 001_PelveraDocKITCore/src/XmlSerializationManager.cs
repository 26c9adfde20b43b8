using System;
using System.Threading.Tasks;
using System.Xml.Serialization;
using System.IO;
using System.Text;
using System.Xml;
using System.Linq;
using System.ComponentModel;
using System.Security.Cryptography;

namespace Pelvera.DocKIT.Core
{
    /// <summary>
    /// XmlSerializationManager contains methods to deserialize a xml file into a object and  to serialize a object into a xml file
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public sealed class XmlSerializationManager<T>
    {
        /// <summary>
        /// Serialize a object into a xml file
        /// </summary>
        /// <param name="serializableObject"></param>
        /// <param name="absoluteFilePath"></param>
        public static void Serialize(T serializableObject, string absoluteFilePath)
        {
            try
            {
                XmlWriterSettings settings = new XmlWriterSettings()
                {
                    Indent = true,
                    OmitXmlDeclaration = false, Encoding = Encoding.UTF8,
                    NamespaceHandling = NamespaceHandling.OmitDuplicates,
                    CheckCharacters = false
                };

                using (FileStream fileStream = new FileStream(absoluteFilePath, File.Exists(absoluteFilePath) ? FileMode.Truncate : FileMode.Create))
                using (XmlWriter writer = XmlWriter.Create(fileStream, settings))
                {
                    var attributes = TypeDescriptor.GetAttributes(typeof(T));
                    var ns = new XmlSerializerNamespaces();
                    foreach (XmlTypeAttribute attribute in attributes.OfType<XmlTypeAttribute>())
                    {
                        ns.Add("", attribute.Namespace);
                        break;
                    }
                    XmlSerializer serializer = new XmlSerializer(typeof(T));
                    serializer.Serialize(writer, serializableObject, ns);
                    writer.Flush();
                    writer.Close();
                }
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Pelvera.DocKIT.Core.LogData.s_171, Resources.Pelvera.DocKIT.Core.LogData.s_3218, new string[] { absoluteFilePath, ex.Message });
            }
        }

        /// <summary>
        /// Deserialize a xml file into a object
        /// </summary>
        /// <param name="absoluteFilePath"></param>
        /// <returns>Deserialized object</returns>
        public static T Deserialize(string absoluteFilePath)
        {
            T deserializeObject = default(T);
            try
            {
                if (File.Exists(absoluteFilePath))
                {
                    using (FileStream fileStream = new FileStream(absoluteFilePath, FileMode.Open, FileAccess.Read))
                    {
                        XmlSerializer deserializer = new XmlSerializer(typeof(T));
                        deserializeObject = (T)deserializer.Deserialize(fileStream);
                        fileStream.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Pelvera.DocKIT.Core.LogData.s_171, Resources.Pelvera.DocKIT.Core.LogData.s_2518, new string[] { absoluteFilePath, ex.Message });
            }

            return deserializeObject;
        }

        /// <summary>
        /// Serialize object into a xml file asychronously
        /// </summary>
        /// <param name="absoluteFilePath"></param>
        /// <param name="serializableObject"></param>
        /// <returns>System.Threading.Tasks.Task instance</returns>
        public static Task SerializeAsync(T serializableObject, string absoluteFilePath)
        {
            return System.Threading.Tasks.Task.Run(()=>Serialize(serializableObject, absoluteFilePath));
        }

        /// <summary>
        /// Deserialize a xml file into object asychronously
        /// </summary>
        /// <param name="absoluteFilePath"></param>
        /// <returns>System.Threading.Tasks.Task of the deserialized object</returns>
        public static Task<T> DeserializeAsync(string absoluteFilePath)
        {
            return System.Threading.Tasks.Task<T>.Run(() => Deserialize(absoluteFilePath));
        }

        /// <summary>
        /// Convert a serializable object into string and save it in a file path
        /// </summary>
        /// <param name="serializableObject"></param>
        /// <param name="absoluteFilePath"></param>
        public static void SerializeSecured(T serializableObject, string absoluteFilePath)
        {
            try
            {
                string secureContent = null;
                using (MemoryStream objMemoryStream = new MemoryStream())
                {
                    XmlWriterSettings settings = new XmlWriterSettings()
                    {
                        Indent = true,
                        OmitXmlDeclaration = false,
                        Encoding = Encoding.UTF8,
                        NamespaceHandling = NamespaceHandling.OmitDuplicates,
                        CheckCharacters = false
                    };

                    using (XmlWriter writer = XmlWriter.Create(objMemoryStream, settings))
                    {
                        var attributes = TypeDescriptor.GetAttributes(typeof(T));
                        var ns = new XmlSerializerNamespaces();
                        foreach (XmlTypeAttribute attribute in attributes.OfType<XmlTypeAttribute>())
                        {
                            ns.Add("", attribute.Namespace);
                            break;
                        }
                        XmlSerializer serializer = new XmlSerializer(typeof(T));
                        serializer.Serialize(writer, serializableObject, ns);
                        writer.Flush();
                        writer.Close();
                    }
                    secureContent = Utilities.Cryptographer.AesEncrypt(Encoding.UTF8.GetString(objMemoryStream.ToArray()), Resources.Pelvera.DocKIT.Core.LogData.s_3219, "SALT_PLACEHOLDER", 2, Resources.Pelvera.DocKIT.Core.LogData.s_3220, 256);
                }

                if (secureContent != null)
                {
                    using (var fileStream = new FileStream(absoluteFilePath, File.Exists(absoluteFilePath) ? FileMode.Truncate : FileMode.Create))
                    using (var writer = new StreamWriter(fileStream))
                    {
                        writer.Write(secureContent);
                        writer.Flush();
                        writer.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Pelvera.DocKIT.Core.LogData.s_171, Resources.Pelvera.DocKIT.Core.LogData.s_3221, new string[] { absoluteFilePath, ex.Message });
            }
        }

        /// <summary>
        /// Decrypt a file saved by SerializeSecured and deserialize its content into a object
        /// </summary>
        /// <param name="absoluteFilePath"></param>
        /// <returns></returns>
        public static T DeserializeSecured(string absoluteFilePath)
        {
            T deserializeObject = default(T);
            try
            {
                if (File.Exists(absoluteFilePath))
                {
                    string deserializeContent = null;
                    using (FileStream fileStream = new FileStream(absoluteFilePath, FileMode.Open, FileAccess.Read))
                    using (StreamReader reader = new StreamReader(fileStream))
                    {
                        deserializeContent = Utilities.Cryptographer.AesDecrypt(reader.ReadToEnd(), Resources.Pelvera.DocKIT.Core.LogData.s_3219, "SALT_PLACEHOLDER", 2, Resources.Pelvera.DocKIT.Core.LogData.s_3220, 256);
                        reader.Close();
                    }

                    if (deserializeContent != null)
                    {
                        using (var memoryStream = new MemoryStream(Encoding.UTF8.GetBytes(deserializeContent)))
                        {
                            XmlSerializer deserializer = new XmlSerializer(typeof(T));
                            deserializeObject = (T)deserializer.Deserialize(memoryStream);
                            memoryStream.Close();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Pelvera.DocKIT.Core.LogData.s_171, Resources.Pelvera.DocKIT.Core.LogData.s_421, new string[] { absoluteFilePath, ex.Message });
            }
            return deserializeObject;
        }

        public static Task SerializeEncryptedAsync(T serializableObject, string absoluteFilePath)
        {
            return Task.Run(() =>
            {
                try
                {
                    XmlWriterSettings settings = new XmlWriterSettings()
                    {
                        Indent = true,
                        OmitXmlDeclaration = false,
                        Encoding = Encoding.UTF8,
                        NamespaceHandling = NamespaceHandling.OmitDuplicates,
                        CheckCharacters = false
                    };

                    using (FileStream fileStream = new FileStream(absoluteFilePath, File.Exists(absoluteFilePath) ? FileMode.Truncate : FileMode.Create))
                    {
                        string passPhrase = Resources.Pelvera.DocKIT.Core.LogData.s_3219; // Can be any string
                        const string saltValue = "SALT_PLACEHOLDER"; // Can be any string
                        const string hashAlgorithm = "SHA1"; // Can be either SHA1 or MD5
                        const int passwordIterations = 2;
                        string initVector = Resources.Pelvera.DocKIT.Core.LogData.s_3220; // Must be 16 bytes
                        const int keySize = 256;

                        // Convert strings defining encryption key characteristics into byte
                        // arrays. Let us assume that strings only contain ASCII values.
                        // If strings include Unicode characters, use Unicode, UTF7, or UTF8
                        // encoding.
                        byte[] initVectorBytes = Encoding.ASCII.GetBytes(initVector);
                        byte[] saltValueBytes = Encoding.ASCII.GetBytes(saltValue);

                        // First, we must create a password, from which the key will be 
                        // derived. This password will be generated from the specified 
                        // passphrase and salt value. The password will be created using
                        // the specified hash algorithm. Password creation can be done in
                        // several iterations.
                        PasswordDeriveBytes password = new PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations);

                        // Use the password to generate pseudo-random bytes for the encryption
                        // key. Specify the size of the key in bytes (instead of bits).
                        byte[] keyBytes = password.GetBytes(keySize / 8);

                        // Create uninitialized Aes encryption object.
                        AesCryptoServiceProvider symmetricKey = new AesCryptoServiceProvider();

                        // It is reasonable to set encryption mode to Cipher Block Chaining
                        // (CBC). Use default options for other symmetric key parameters.
                        symmetricKey.Mode = CipherMode.CBC;

                        // Generate encryptor from the existing key bytes and initialization 
                        // vector. Key size will be defined based on the number of the key 
                        // bytes.
                        ICryptoTransform encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes);

                        // Define cryptographic stream (always use Write mode for encryption).
                        using (CryptoStream cryptoStream = new CryptoStream(fileStream, encryptor, CryptoStreamMode.Write))
                        using (XmlWriter writer = XmlWriter.Create(cryptoStream, settings))
                        {
                            var attributes = TypeDescriptor.GetAttributes(typeof(T));
                            var ns = new XmlSerializerNamespaces();
                            foreach (XmlTypeAttribute attribute in attributes.OfType<XmlTypeAttribute>())
                            {
                                ns.Add("", attribute.Namespace);
                                break;
                            }
                            XmlSerializer serializer = new XmlSerializer(typeof(T));
                            serializer.Serialize(writer, serializableObject, ns);
                            writer.Flush();
                            writer.Close();
                        }
                    }
                }
                catch (Exception ex)
                {
                    Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Pelvera.DocKIT.Core.LogData.s_171, Resources.Pelvera.DocKIT.Core.LogData.s_915, new string[] { absoluteFilePath, ex.Message });
                }
            });
        }

        public static Task<T> DeserializeEncryptedAsync(string absoluteFilePath)
        {
            return Task<T>.Run(() =>
            {
                T deserializeObject = default(T);
                try
                {
                    if (File.Exists(absoluteFilePath))
                    {
                        using (FileStream fileStream = new FileStream(absoluteFilePath, FileMode.Open, FileAccess.Read))
                        {
                            string passPhrase = Resources.Pelvera.DocKIT.Core.LogData.s_3219; // Can be any string
                            const string saltValue = "SALT_PLACEHOLDER"; // Can be any string
                            const string hashAlgorithm = "SHA1"; // Can be either SHA1 or MD5
                            const int passwordIterations = 2;
                            string initVector = Resources.Pelvera.DocKIT.Core.LogData.s_3220; // Must be 16 bytes
                            const int keySize = 256;

                            byte[] initVectorBytes = Encoding.ASCII.GetBytes(initVector);
                            byte[] saltValueBytes = Encoding.ASCII.GetBytes(saltValue);

                            // First, we must create a password, from which the key will be 
                            // derived. This password will be generated from the specified 
                            // passphrase and salt value. The password will be created using
                            // the specified hash algorithm. Password creation can be done in
                            // several iterations.
                            PasswordDeriveBytes password = new PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations);

                            // Use the password to generate pseudo-random bytes for the encryption
                            // key. Specify the size of the key in bytes (instead of bits).
                            byte[] keyBytes = password.GetBytes(keySize / 8);

                            // Create uninitialized Aes encryption object.
                            AesCryptoServiceProvider symmetricKey = new AesCryptoServiceProvider();

                            // It is reasonable to set encryption mode to Cipher Block Chaining
                            // (CBC). Use default options for other symmetric key parameters.
                            symmetricKey.Mode = CipherMode.CBC;

                            // Generate decryptor from the existing key bytes and initialization 
                            // vector. Key size will be defined based on the number of the key 
                            // bytes.
                            ICryptoTransform decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes);
                            using (CryptoStream cryptoStream = new CryptoStream(fileStream, decryptor, CryptoStreamMode.Read))
                            {
                                XmlSerializer deserializer = new XmlSerializer(typeof(T));
                                deserializeObject = (T)deserializer.Deserialize(cryptoStream);
                                cryptoStream.Close();
                            }
                            fileStream.Close();
                        }
                    }
                }
                catch (Exception ex)
                {
                    Core.Logging.LogService.ActiveLogWriter.WriteError(Guid.Empty, Resources.Pelvera.DocKIT.Core.LogData.s_171, Resources.Pelvera.DocKIT.Core.LogData.s_3020, new string[] { absoluteFilePath, ex.Message });
                }

                return deserializeObject;
            });
        }
    }
}
