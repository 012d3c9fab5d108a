/*
 * Holds shared Newtonsoft settings and extension helpers for turning objects into JSON and back,
 * plus two converter types. CloneJS, ToJson and ToObject all use the same settings. ReadPoint3d
 * and ToObjectId parse text into AutoCAD values.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad.Utils.DXF;
using lorlaVik.Common;
using lorlaVik.Controls;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Linq;
using System.Reflection;
using Window = Autodesk.AutoCAD.Windows.Window;

namespace AutoToc
{
    public static class JsonConverters
    {
        /// <summary>
        /// Converters are found by reflection. A type is taken if its lowercased name starts with
        /// "jsonconverter" and it is not abstract, or if its name starts with "noconverter",
        /// because &amp;&amp; binds tighter than ||. Only instances that are JsonConverter are
        /// kept. With DefaultValueHandling.Ignore, a member equal to its type default (false, 0,
        /// null) is left out of the output.
        /// </summary>
        public static JsonSerializerSettings _JsonSerializerSettings =new()
        {
            DefaultValueHandling = DefaultValueHandling.Ignore,
            Converters = typeof(JsonConverters)
                      .GetTypes(u => u.Name.ToLower().StartsWith
                                  ("jsonconverter") && !u.IsAbstract || u.Name.ToLower().StartsWith("noconverter"))
                      .Select(u => u.GetInstance()).OfType<JsonConverter>().ToList(),
        };

        /// <summary>
        /// Makes a deep copy by serializing and deserializing, so JsonIgnore members come back at
        /// their initial values.
        /// </summary>
        public static T CloneJS<T>(this T obj) where T : new()
        {
            return obj.ToJson().ToObject<T>();
        }

        public static string ToJson(this object obj)
        {
            return JsonConvert.SerializeObject(obj, _JsonSerializerSettings);
        }

        public static T ToObject<T>(this string str) where T : new()
        {
            return JsonConvert.DeserializeObject<T>(str, _JsonSerializerSettings);
        }

        /// <summary>
        /// The current token must be a string, otherwise the cast throws. Parts that fail to parse
        /// become 0, e.g. "1,abc,3" gives 1, 0, 3 before ToPoint3d.
        /// </summary>
        public static Point3d ReadPoint3d(this JsonReader reader)
        {
            var array = (string)reader.Value;
            return array.Split(',').Select(x => double.TryParse(x, out double m) ? m : 0).ToArray().ToPoint3d();
        }

        /// <summary>
        /// Parentheses are removed and the rest is read as a base-16 Int64 pointer value, e.g.
        /// "(1A2B)" becomes 0x1A2B. Any parse error returns ObjectId.Null.
        /// </summary>
        public static ObjectId ToObjectId(this string str, Database _db = null)
        {
            if (_db == null)
                _db = Utils.CurrentDB;

            try { return new ObjectId((IntPtr)Convert.ToInt64(str.Replace("(", "").Replace(")", ""), 16)); }
            catch { return ObjectId.Null; }
        }
    }
    /// <summary>
    /// Applies only to its nested DTO type. Writing emits just the wrapped value, and reading
    /// deserializes a TValue and wraps it again. Its name does not pass the settings' name filter.
    /// </summary>
    internal class WrapWithValueConverter<TValue> : JsonConverter
    {
        public override bool CanConvert(Type objectType)
        {
            return objectType == typeof(DTO);
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            serializer.Serialize(writer, ((DTO)value).value);
        }

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            var t = serializer.Deserialize<TValue>(reader);
            return new DTO { value = t };
        }

        class DTO
        {
            /// <summary>
            /// NoConverter declines both reading and writing, so the serializer handles this
            /// property with its default contract.
            /// </summary>
            [JsonConverter(typeof(NoConverter))]
            public TValue value { get; set; }

            public object GetValue()
            {
                return value;
            }
        }
    }

    /// <summary>
    /// Reports that it can convert any type but declines both reading and writing, so Newtonsoft
    /// does not call these methods; they throw if called directly.
    /// </summary>
    public class NoConverter : JsonConverter
    {
        public override bool CanConvert(Type objectType)
        {
            return true;
        }

        public override bool CanRead => false;

        public override object ReadJson(JsonReader reader, Type objectType,
            object existingValue, JsonSerializer serializer)
        {
            throw new NotSupportedException();
        }

        public override bool CanWrite => false;

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            throw new NotSupportedException();
        }
    }
}
