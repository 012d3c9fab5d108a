/*
 * Derives a 32-byte Rijndael key and a 16-byte IV from a secret string's hash, then encrypts or
 * decrypts byte arrays in one pass. GenerateKey stores both in private properties. Transform loads
 * them into a new Rijndael instance per call, so GenerateKey must run first. Each Transform call
 * creates and releases its own algorithm, transform and memory stream.
 */
using System.IO;
using System.Security.Cryptography;

namespace lorlaVik.License {
    public class AlgorithmRijndael : Encryptor {
        public AlgorithmRijndael( string secretKey, AlgorithmKeyType AlgType ) : base( secretKey, AlgType ) { }

        private byte[] Key { get; set; }
        private byte[] IV { get; set; }
        /// <summary>
        /// Key is filled from the start of the digest. IV takes 16 digest bytes copied in reverse
        /// from a range that depends on the hash type.
        /// </summary>
        public override void GenerateKey( string secretKey, AlgorithmKeyType type ) {
            this.Key = new byte[ 32 ];
            this.IV = new byte[ 16 ];
            var p = System.Text.Encoding.UTF8.GetBytes( secretKey );

            switch ( type ) {
                case AlgorithmKeyType.SHA1:
                    using ( SHA1Managed sha = new SHA1Managed() ) {
                        sha.ComputeHash( p );
                        byte[] sha1 = sha.Hash;
                        for ( int i = 0; i < 20; i++ ) this.Key[ i ] = sha1[ i ];
                        // j runs from 16 down to 1, so IV[0] is hash[16] and IV[15] is hash[1].
                        for ( int j = 16; j > 0; j-- ) this.IV[ 16 - j ] = sha1[ j ];
                    }
                    break;
                case AlgorithmKeyType.SHA256:
                    using ( SHA256Managed sha = new SHA256Managed() ) {
                        sha.ComputeHash( p );
                        byte[] sha256 = sha.Hash;
                        for ( int i = 0; i < 32; i++ ) this.Key[ i ] = sha256[ i ];
                        // As with SHA1, IV reverses bytes 16 down to 1, so those IV bytes also
                        // appear in the 32-byte key.
                        for ( int j = 16; j > 0; j-- ) this.IV[ 16 - j ] = sha256[ j ];
                    }
                    break;
                case AlgorithmKeyType.SHA384:
                    using ( SHA384Managed sha = new SHA384Managed() ) {
                        sha.ComputeHash( p );
                        byte[] sha384 = sha.Hash;
                        for ( int i = 0; i < 32; i++ ) this.Key[ i ] = sha384[ i ];
                        // SHA384's 48 bytes split cleanly: bytes 0–31 form the key and bytes 47
                        // down to 32 form the IV, so IV[0] is hash[47].
                        for ( int j = 47; j > 31; j-- ) this.IV[ 47 - j ] = sha384[ j ];
                    }
                    break;
                case AlgorithmKeyType.SHA512:
                    using ( SHA512Managed sha = new SHA512Managed() ) {
                        sha.ComputeHash( p );
                        byte[] sha512 = sha.Hash;
                        for ( int i = 0; i < 32; i++ ) this.Key[ i ] = sha512[ i ];
                        // The key uses bytes 0–31 and the IV uses bytes 63 down to 48, leaving
                        // bytes 32–47 unused.
                        for ( int j = 63; j > 47; j-- ) this.IV[ 63 - j ] = sha512[ j ];
                    }
                    break;
                case AlgorithmKeyType.MD5:
                    using ( MD5CryptoServiceProvider md = new MD5CryptoServiceProvider() ) {
                        md.ComputeHash( p );
                        byte[] md5 = md.Hash;
                        for ( int i = 0; i < 16; i++ ) this.Key[ i ] = md5[ i ];
                        // All 16 MD5 bytes go into the IV in reverse, so IV[0] is md5[15] and
                        // IV[15] is md5[0]. The same bytes in their original order begin the key.
                        for ( int j = 15; j > -1; j-- ) this.IV[ 15 - j ] = md5[ j ];
                    }
                    break;
            }
        }

        /// <summary>
        /// Null or empty data returns null without touching the cipher. Otherwise the whole input
        /// is written at once.
        /// </summary>
        public override byte[] Transform( byte[] data, TransformType type ) {
            MemoryStream ms = null;
            ICryptoTransform ct = null;
            Rijndael rijndael = Rijndael.Create();
            try {
                ms = new MemoryStream();
                rijndael.Key = this.Key;
                rijndael.IV = this.IV;
                // Only DECRYPT chooses the decryptor; every other TransformType value encrypts.
                ct = ( type == TransformType.DECRYPT ) ? rijndael.CreateDecryptor() : rijndael.CreateEncryptor();
                if ( data != null && data.Length != 0 ) {
                    var cs = new CryptoStream( ms, ct, CryptoStreamMode.Write );
                    cs.Write( data, 0, data.Length );
                    // With 16-byte blocks and default PKCS7 padding, encrypting 5 bytes yields 16
                    // and encrypting 16 bytes yields 32. On decrypt, bad padding throws here.
                    cs.FlushFinalBlock();
                    return ms.ToArray();
                } 
                return null;
            }
            catch ( CryptographicException cex ) {
                // The exception is rethrown as a new CryptographicException that keeps only the
                // original message text.
                throw new CryptographicException( cex.Message );
            }
            finally {
                // This runs after the result array is taken and releases the key material, the
                // transform and the stream on every path.
                rijndael?.Clear();
                ct?.Dispose();
                ms.Close();
            }
        }
    }
}
