/*
 * Holds one registration record and fills it from a DataRow by matching each public property name
 * to a column of the same name. Values are converted according to the property's type. Any
 * conversion that throws is skipped, so that property keeps its default. CInt and CDouble are
 * lenient parsers used for numeric text.
 */
using System.Reflection;
using System.Data;
using System;
using System.Management;
using System.Security.Cryptography;
using System.Security.Principal;
using System.Security;

namespace lorlaVik.Register {
    public class RegisterUser {
        public int ID { get; set; }
        public string Date { get; set; }
        public string Prefix { get; set; }
        public string Name { get; set; }
        public string Email { get; set; }
        public string Phone { get; set; }
        public string Address { get; set; }
        public string App { get; set; }
        public string AutoCAD { get; set; }
        public string HDD { get; set; }
        public string MachineID { get; set; }
        public string Note { get; set; }
        public bool isValid { get; set; }
        public string License { get; set; }
        public DateTime Expired { get; set; }
        public RegisterUser() {
        }
        public RegisterUser(DataRow r) {
            // Each property needs a column with the same name, because a missing column makes the
            // indexer throw outside the try. DBNull is not null, so it passes the check; it
            // becomes "" for strings and 0 for ints, while the bool cast and DateTime.Parse throw
            // and are skipped.
            foreach(PropertyInfo p in this.GetType().GetProperties()) {
                if(r[p.Name] != null) {
                    try {
                        object v = null;
                        if(p.PropertyType == typeof(string))
                            v = r[p.Name].ToString();
                        else if(p.PropertyType == typeof(double))
                            v = CDouble(r[p.Name].ToString());
                        else if(p.PropertyType == typeof(int))
                            v = CInt(r[p.Name].ToString());
                        else if(p.PropertyType == typeof(bool))
                            v = (bool)r[p.Name];
                        else if(p.PropertyType == typeof(DateTime))
                            v = DateTime.Parse(r[p.Name].ToString());
                        p.SetValue(this, v);
                    } catch {
                    }
                }
            }
        }
        public static double CDouble(object obj, double def = 0) {
            var v = def;
            try {
                // A null obj throws at ToString, which is caught, so def is returned.
                double.TryParse(obj.ToString(), out v);
            } catch {
            }
            return v;
        }

        public static int CInt(string str, int def = 0) {
            var v = def;
            // Parsing uses the current culture, so "12" gives 12.
            int.TryParse(str, out v);
            return v;
        }
    }
}
