/*
 * Converts an object to double, int, string or bool through its string form. A generic wrapper
 * returns a caller-given default when no conversion applies.
 */
using System;

namespace lorlaVik
{
    public static class Converts
    {
        public static object Convert(this object ret, Type type0)
        {
            if(type0 == typeof(double))
                return Maths.ToDouble(ret.ToString(), 0);
            else if(type0 == typeof(int))
                return Maths.ToInt(ret.ToString(), 0); 
            else if (type0 == typeof(string))
                return ret.ToString();
            else if (type0 == typeof(bool))
                return ret.ToString().IsTrue();
            // Any other target type gives null, which the generic overload turns into its default.
            return null;
        }

        public static T Convert<T>(this object ret, T def)
        {
            if (ret != null)
            {
                // A value that already is a T is returned unchanged. A string converted with a
                // DateTime default returns that default, because Convert(Type) gives null for
                // DateTime.
                if (ret is T retType)
                    return retType;
                object convertedValue = ret.Convert(typeof(T));
                if (convertedValue != null)
                {
                    return (T)convertedValue;
                }
            }
            return def;
        }
    }
}
