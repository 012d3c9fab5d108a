using System;

namespace lorlaVik.AutoCad
{

    /// <summary>
    /// Helper class for throwing exceptions if problems occur.
    /// </summary>
    internal static class Assert
    {

        /// <summary>
        /// Throws an ArgumentNullException if the given object is null.
        /// </summary>
        /// <param name="obj">The object to test.</param>
        /// <param name="paramName">The name of the parameter used to generate the input object.</param>
        /// <exception cref="System.ArgumentNullException">Thrown if <paramref name="obj"/> is <c>null</c>.</exception>
        public static void IsNotNull<T>(T obj, string paramName) where T: class
        {
            // The "is null" pattern ignores any overloaded == on T, so only a real null reference
            // fails.
            if (obj is null) { throw new ArgumentNullException(paramName); }
        }

        /// <summary>
        /// Throws an ArgumentException if the given string is either null, empty, or only white-space.
        /// </summary>
        /// <param name="str">The string to test.</param>
        /// <param name="paramName">The name of the parameter used to generate the input string.</param>
        /// <exception cref="System.ArgumentException">Thrown if <paramref name="str"/> is either "empty" or consists only of white-space characters.</exception>
        public static void IsNotNullOrWhiteSpace(string str, string paramName)
        {
            // A null string also ends up here and throws ArgumentException, not
            // ArgumentNullException. The message is always the fixed text "eNullOrWhiteSpace".
            if (string.IsNullOrWhiteSpace(str)) { throw new ArgumentException("eNullOrWhiteSpace", paramName); }
        
        }
    }
}
