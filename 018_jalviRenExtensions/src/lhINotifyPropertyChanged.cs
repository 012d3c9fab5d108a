/*
 * Base for view models that raise PropertyChanged and, when given a non-empty key path, mirror
 * simple-typed properties through Regs. The constructor reads each qualifying property back and
 * converts it to its type. OnPropertyChanged writes changed values out under the same path and
 * name, and SetField ties field assignment to that notification.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace jalviRen.Extensions
{
    public class lhINotifyPropertyChanged : INotifyPropertyChanged
    {
        /// <summary>
        /// The constructor load and the OnPropertyChanged save both use this path; null or empty
        /// turns both off.
        /// </summary>
        public string kpath = "";

        public lhINotifyPropertyChanged(string _kpath = null)
        {
            kpath = _kpath;
            if (!string.IsNullOrEmpty(_kpath))
            { 
                Debug.Print("\n\nnew lhMMView: ");

                PropertyInfo[] props = GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);

                // Only writable, simple-typed properties whose current value is non-null are
                // loaded. For example, an int property initialised to 5 passes 5 to Regs.Get, and
                // the converted result replaces it.
                foreach (PropertyInfo prop in props.Where(x => x.CanWrite && IsSimple(x.PropertyType) && x.GetValue(this) != null))
                {
                    prop.SetValue(this, Convert(Regs.Get<object>(kpath, prop.Name, prop.GetValue(this), RegTFType.YesNo), prop.PropertyType));
                }
            }
        }

        /// <summary>
        /// Nullable&lt;T&gt; is unwrapped recursively, so int? counts as simple while object does
        /// not.
        /// </summary>
        public bool IsSimple(Type type)
        {
            if (type.IsGenericType && type.GetGenericTypeDefinition() == typeof(System.Nullable<>))
            {
                // nullable type, check if the nested type is simple.
                return IsSimple(type.GetGenericArguments()[0]);
            }

            return type.IsPrimitive
              || type.IsEnum
              || type.Equals(typeof(string))
              || type.Equals(typeof(decimal));
        }

        public object Convert(object ret, Type type0)
        {
            // Converts through the string form; double and int fall back to 0, and unlisted types
            // give null.
            if (type0 == typeof(double)) return Maths.ToDouble(ret.ToString(), 0d);
            else if (type0 == typeof(int)) return Maths.ToInt(ret.ToString(), 0);
            else if (type0 == typeof(string)) return ret.ToString();
            else if (type0 == typeof(bool)) return StringExtensions.IsTrue(ret.ToString());
            else return null;
        }

        public event PropertyChangedEventHandler PropertyChanged;



        public void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));

                // The write sits inside the null check, so it happens only while a handler is
                // subscribed.
                if (!string.IsNullOrEmpty(kpath)) Regs.Set<object>(kpath, propertyName, GetType().GetProperty(propertyName).GetValue(this), RegTFType.YesNo);
            }
        }

        /// <summary>
        /// Assigns and notifies on every call, even for an unchanged value, and always returns
        /// true.
        /// </summary>
        protected bool SetField<T>(ref T field, T value, string propertyName)
        {
            Debug.Print($"\nSetField: field={(field != null ? field.ToString() : null)} value={(value != null ? value.ToString() : null)} propertyName={propertyName}");

            field = value;
            OnPropertyChanged(propertyName);
            return true;
        }

        /// <summary>
        /// Prints List&lt;string&gt; properties joined with commas and other IList properties as
        /// their Count, and skips nulls; a throwing getter is logged and left out.
        /// </summary>
        public string PrincNewLines(string splitter = "\n")
        {
            List<string> strs = new List<string>();

            foreach (var p in GetType().GetProperties())
            {
                try
                {
                    List<string> co = p.GetValue(this) as List<string>;
                    if (co != null)
                        strs.Add(p.Name + ": " + StringExtensions.Join(co, ", "));
                    else
                    {
                        var _cv = p.GetValue(this) as System.Collections.IList;
                        if (_cv != null)
                            strs.Add(p.Name + ": " + _cv.Count.ToString());

                        else
                        {
                            if (p.GetValue(this, null) != null)
                                strs.Add(p.Name + ": " + p.GetValue(this, null).ToString());
                        }
                    }
                }
                catch (Exception ex)
                {
                    try
                    {
                        Debug.Print("PrincNewLines: " + ex.Message + "\n" + p.Name);
                    }
                    catch
                    {
                        Debug.Print("PrincNewLines: " + ex.Message + "\n" + p.Name);
                    }
                }
            }
            return string.Join(splitter, strs.ToArray());
        }
    }
}
