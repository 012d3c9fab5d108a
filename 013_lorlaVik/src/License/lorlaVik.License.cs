/*
 * Declares five enumerations for hash algorithms, cipher algorithms, editions, licence types and
 * transform directions. Each starts at zero, so None, STANDARD, TRIAL and ENCRYPT are the defaults
 * for unset fields.
 */
namespace lorlaVik.License
{
    public enum AlgorithmKeyType
    {
        None,
        SHA1,
        SHA256,
        SHA384,
        SHA512,
        MD5
    }

    public enum AlgorithmType
    {
        None,
        Rijndael,
        TripleDES,
        DES
    }

    public enum Edition
    {
        STANDARD,
        PROFESSIONAL,
        ENTERPRISE,
        ULTIMATE
    }

    public enum LicenseType
    {
        TRIAL,
        FULL
    }

    public enum TransformType
    {
        ENCRYPT,
        DECRYPT
    }
}
