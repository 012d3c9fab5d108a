/*
 * Holds descriptive text fields and a numeric id for an application entry. The DataRow constructor
 * fills each public property from the row column with the same name, converting by property type,
 * and skips any property whose column lookup, conversion or assignment fails.
 */
using System;
using System.Data;
using System.Reflection;

namespace lorlaVik.Register
{
    public class AppDetail
    {
        public Int32 ID { get; set; }
        public string Name { get; set; }
        public string Author { get; set; }
        public string Version { get; set; }
        public string License { get; set; }
        public string DescribeENG { get; set; }
        public string DescribeVNI { get; set; }
        public string Link { get; set; }
        public string App { get; set; }

        public AppDetail() { }
        /// <summary>
        /// Properties are matched to columns by exact property name through reflection. A missing
        /// column makes the indexer throw, and the empty catch then leaves that property at its
        /// default. A DBNull cell is not null, so a string property gets the empty text from
        /// DBNull's ToString.
        /// </summary>
        public AppDetail(DataRow r)
        {
            foreach (PropertyInfo p in this.GetType().GetProperties())
            {
                try
                {
                    if (r[p.Name] != null)
                    {
                        object value = null;
                        // ID is Int32, so it takes the int branch through Maths.CInt with 0 as the
                        // second argument; every other current property is a string.
                        if (p.PropertyType == typeof(string)) value = r[p.Name].ToString();
                        else if (p.PropertyType == typeof(double)) value = Maths.CDouble(r[p.Name].ToString(),0);
                        else if (p.PropertyType == typeof(int)) value = Maths.CInt(r[p.Name].ToString(),0);
                        else if (p.PropertyType == typeof(bool)) value = (bool)r[p.Name];
                        p.SetValue(this, value, null);
                    }
                }
                catch { }
            }
        }
    }
}
