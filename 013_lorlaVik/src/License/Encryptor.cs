/*
 * Holds license data shapes and a symmetric-encryption layer that converts between text and bytes.
 * Encryptor subclasses supply the key setup and the raw byte transform. The base class wraps that
 * transform with UTF-8 and Base64, so encrypted text travels as Base64 and decrypted output comes
 * back as UTF-8. ObjectEncryptor picks a subclass on each call from the algorithm type, builds it
 * with the secret key and runs one string through it.
 */
using lorlaVik.Register;
using System;
using System.Security.Principal;
using System.Text;
using System.Security.Cryptography;
using System.Management;
using System.Data;

namespace lorlaVik.License {
    #region Helpers
    public class LicenseInfo {
        public string FullName { get; set; }
        public string ProductKey { get; set; }
        public int Day { get; set; }
        public int Month { get; set; }
        public int Year { get; set; }
        /// <summary>
        /// Throws ArgumentOutOfRangeException when the three parts don't form a real date,
        /// including the all-zero state of a freshly created instance.
        /// </summary>
        public DateTime CheckDate => new DateTime(Year, Month, Day).Date;
        /// <summary>
        /// Fields are joined with '#' and the numbers are not padded, so a Day of 5 appears as "5",
        /// not "05".
        /// </summary>
        public string Data => $"{FullName}#{ProductKey}#{Day}#{Month}#{Year}";

    }
    public class KeyValuesClass {
        public byte Header { get; set; }
        public byte Footer { get; set; }
        public byte ProductCode { get; set; }
        public Edition Edition { get; set; }
        public Byte Version { get; set; }
        public LicenseType Type { get; set; }
        public DateTime Expiration { get; set; }
    }

    #region Algorithm
    /// <summary>
    /// Subclasses implement GenerateKey and Transform; every other member only adapts input and
    /// output around Transform.
    /// </summary>
    public abstract class Encryptor {
        //Encrypt or decrypt one string object and return the result
        public string ObjectCryptography(string data, TransformType type) {
            string results = null;
            try {
                // Empty input yields null rather than an empty ciphertext, and Transform is not
                // called.
                if (data.Length > 0) {
                    switch (type) {
                        case TransformType.ENCRYPT: results = Convert.ToBase64String(Transform(Encoding.UTF8.GetBytes(data), TransformType.ENCRYPT)); break;
                        // Decryption expects Base64 text; malformed input raises FormatException,
                        // which passes straight out because only CryptographicException is caught.
                        case TransformType.DECRYPT: results = Encoding.UTF8.GetString(Transform(Convert.FromBase64String(data), TransformType.DECRYPT)); break;
                    }
                }
            }
            catch (CryptographicException cryptEx) {
                throw cryptEx;
            }
            return results;
        }

        public byte[] ObjectCryptography(byte[] data, TransformType type) {
            byte[] results = null;
            try {
                // Null or empty arrays return null without reaching Transform.
                if (data != null && data.Length > 0) {
                    switch (type) {
                        case TransformType.ENCRYPT: results = Transform(data, TransformType.ENCRYPT); break;
                        case TransformType.DECRYPT: results = Transform(data, TransformType.DECRYPT); break;
                    }
                }
            }
            catch (CryptographicException cryptEx) {
                throw cryptEx;
            }
            return results;
        }

        public abstract void GenerateKey(string secretKey, AlgorithmKeyType type);
        public abstract byte[] Transform(byte[] data, TransformType type);

        public Encryptor(string secretKey, AlgorithmKeyType AlgType) {
            // This call dispatches to the subclass from inside the base constructor, so it runs
            // before the subclass constructor body; key setup must not rely on fields that the
            // subclass constructor assigns.
            GenerateKey(secretKey, AlgType);

        }

        //Encrypt a string data
        public string Encrypt(string data) {
            try {
                // Behaves like the string overload of ObjectCryptography with ENCRYPT, including
                // null for empty input.
                return data.Length > 0 ? Convert.ToBase64String(Transform(Encoding.UTF8.GetBytes(data), TransformType.ENCRYPT)) : null;
            }
            catch (CryptographicException cryptEx) {
                throw cryptEx;
            }
        }

        //Decrypt a string data
        public string Decrypt(string data) {
            try {
                return data.Length > 0 ? Encoding.UTF8.GetString(Transform(Convert.FromBase64String(data), TransformType.DECRYPT)) : null;
            }
            catch (CryptographicException cryptEx) {
                throw cryptEx;
            }
        }
    }
    #endregion

    #region Object Encryptor
    public class ObjectEncryptor {
        protected Encryptor Encryptor { get; set; }
        /// <summary>
        /// A new algorithm instance, and with it a fresh key setup, is created on every call and
        /// stored in Encryptor, replacing the previous one.
        /// </summary>
        public virtual string ObjectCryptography(string secretKey, string data, TransformType type, AlgorithmType algType, AlgorithmKeyType algKeyType) {
            string results = null;
            switch (algType) {
                case AlgorithmType.Rijndael:
                    Encryptor = new AlgorithmRijndael(secretKey, algKeyType);
                    results = Encryptor.ObjectCryptography(data, type);
                    break;
                case AlgorithmType.TripleDES:
                    Encryptor = new AlgorithmTripleDES(secretKey, algKeyType);
                    results = Encryptor.ObjectCryptography(data, type);
                    break;
                case AlgorithmType.DES:
                    Encryptor = new AlgorithmDES(secretKey, algKeyType);
                    results = Encryptor.ObjectCryptography(data, type);
                    break;
            }
            return results;
        }
    }
    #endregion
    #endregion
}
