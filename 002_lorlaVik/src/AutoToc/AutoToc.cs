/*
 * Serializes AutoCAD values to and from JSON. One shared settings object registers
 * WrapWithValueConverter for Point3d, ObjectId, Extents3d and Polyline, and ToJson, ToObject and
 * CloneJS all go through it, so a clone is a write-then-read round trip. On writing, an ObjectId
 * gets an added Handle string. On reading, that handle is turned back into an ObjectId by
 * ToObjectId, Point3d is rebuilt from X/Y/Z by ReadPoint3d, and Extents3d is grown from its point
 * properties. NoConverter sits on the DTO's value so that value is read with default handling, not
 * by the wrapping converter again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using lorlaVik;
using lorlaVik.AutoCad;
using System.Reflection;

namespace AutoToc
{
    /// <summary>
    /// Derived JSonConverters for AcDb Types
    /// </summary>
    public static class JsonConverters
    {
        /// <summary>
        /// TypeNameHandling.Auto writes $type only where the runtime type differs from the declared
        /// one; this public static instance is shared by every helper here, so changing it changes
        /// all of them.
        /// </summary>
        public static JsonSerializerSettings _JsonSerializerSettings
            = new JsonSerializerSettings()
            {
                TypeNameHandling = TypeNameHandling.Auto,
                Converters = {
            new WrapWithValueConverter<Point3d>(),
            new WrapWithValueConverter<ObjectId>(),
            new WrapWithValueConverter<Extents3d>(),
            new WrapWithValueConverter<Polyline>(),
        }
            };
        /// <summary>
        /// Because ToObject catches parse errors, a failed clone returns a fresh new T() rather
        /// than throwing.
        /// </summary>
        public static T CloneJS<T>(this T obj) where T : new()
            => obj.ToJson().ToObject<T>();
         public static string ToJson(this object obj)
            => JsonConvert.SerializeObject(obj, _JsonSerializerSettings);

        public static T ToObject<T>(this string str) where T : new()
        {
            T ret;
            try
            {
                ret = JsonConvert.DeserializeObject<T>(str, _JsonSerializerSettings);
            }
            catch (System.Exception ee)
            {
                // Any deserialization error is printed and replaced by a default-constructed T, so
                // callers cannot tell a parse failure from an empty object.
                EDs.Princ("JsonConverters.ToObject ee=" + ee, "");
                ret = new T();
            }
            return ret;
        }

        // Define a method to deserialize a Point3d object from a JSON reader.
        public static Point3d ReadPoint3d(this JsonReader reader)
        {
            {
                // Expects the reader on StartObject; this moves it to the first property name, and
                // the loop leaves it on the matching EndObject.
                reader.Read();
                var propertyDict = new Dictionary<string, object>();

                while (reader.TokenType != JsonToken.EndObject)
                {
                    if (reader.TokenType != JsonToken.PropertyName)
                        throw new FormatException(
                            "Expected a property name, got: " + reader.TokenType);
                    var propertyName = reader.Value.ToString();
                    reader.Read();

                    // A repeated property name throws, because Dictionary.Add rejects duplicate
                    // keys.
                    propertyDict.Add(propertyName, reader.Value);
                    reader.Read();
                }

                // Missing coordinates become 0, e.g. {"X":1,"Y":2} gives (1,2,0).
                return new Point3d(
                    propertyDict.ContainsKey("X") ? Maths.CDouble(propertyDict["X"], 0) : 0,
                    propertyDict.ContainsKey("Y") ? Maths.CDouble(propertyDict["Y"], 0) : 0,
                    propertyDict.ContainsKey("Z") ? Maths.CDouble(propertyDict["Z"], 0) : 0);
            }
        }

        public static ObjectId ToObjectId(this string str, Database _db = null)
        {
            try
            {
                // With no database passed and no host services, there is nothing to resolve
                // against.
                if (_db == null && HostApplicationServices.Current == null) return ObjectId.Null;
                Database db = _db ?? HostApplicationServices.WorkingDatabase;

                if (db != null)
                {
                    // Empty text and "0" give ObjectId.Null; other text is parsed as hexadecimal,
                    // e.g. "1A" gives 26, and non-hex text throws, is caught below and also ends
                    // in Null.
                    if (str != "" && str != "0")
                    {
                        long lng = Convert.ToInt64(str, 16);
                        if (lng > 0)
                        {
                            Handle h = new Handle(lng);
                            ObjectId id;
                            // A handle not present in the database yields Null instead of an
                            // exception.
                            if (db.TryGetObjectId(h, out id))
                                return id;
                            return ObjectId.Null;
                        }
                    }
                }
            }
            catch (System.Exception ex) { System.Diagnostics.Debug.Print("GetObjectId: " + ex.Message); }
            return ObjectId.Null;
        }
    }

    //ReadJson(JsonReader, Type, Object, JsonSerializer) for a few target type 

    class WrapWithValueConverter<TValue> : JsonConverter
    {
        /// <summary>
        /// Matches TValue and any type derived from it, e.g. subclasses of Polyline for that
        /// instance.
        /// </summary>
        public override bool CanConvert(Type objectType)
            => typeof(TValue).IsAssignableFrom(objectType);

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            JToken t = JToken.FromObject(value);

            // Primitives and arrays are written unchanged; only object-shaped values get the
            // changes below.
            if (t.Type != JTokenType.Object)
            {
                t.WriteTo(writer);
            }
            else if (value is ObjectId idd)
            {
                JObject o = (JObject)t;
                // The handle string is what ReadJson later uses to find the ObjectId again.
                o["Handle"] = idd.Handle.ToString();
                o.WriteTo(writer);
            }
            else
            {
                JObject o = (JObject)t;
                // Entity values get an extra first property before their members are written.
                if (value is Entity) o.AddFirst(new JProperty("un-readable"));
                o.WriteTo(writer);
            }
        }

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            object ret = null;
            // A JSON null yields null even when the target is a struct.
            if (reader.TokenType == JsonToken.Null)
                return null;

            if (objectType == typeof(Extents3d))
            {
                // Begin to iterate the properties.
                if (reader.TokenType == JsonToken.StartObject)
                {
                    reader.Read();

                    var extents = new Extents3d();
                    // The first matching point seeds a zero-size box and later ones widen it, e.g.
                    // (0,0,0) then (2,3,0) give Min (0,0,0) and Max (2,3,0).
                    bool firstPoint = true;

                    #region this part if for propery's wichi are not JsonConvertable
                    while (reader.TokenType != JsonToken.EndObject)
                    {
                        if (reader.TokenType != JsonToken.PropertyName)
                            throw new FormatException(
                                "Expected a property name, got: " + reader.TokenType);
                        var propertyName = reader.Value.ToString();
                        // Values of other properties are skipped whole, so nested objects are
                        // passed over.
                        if (propertyName.Any("point"))
                        {
                            reader.Read();
                            var pt = reader.ReadPoint3d();
                            if (firstPoint) { extents = new Extents3d(pt, pt); firstPoint = false; }
                            else extents.AddPoint(pt);
                        }
                        else { reader.Read(); reader.Skip(); }
                        // Steps past the end of the value just handled, to the next property name
                        // or the outer EndObject.
                        reader.Read();
                    }
                    #endregion

                    return extents;
                }
            }
            else if (objectType == typeof(ObjectId))
            {
                // Begin to iterate the properties.
                if (reader.TokenType == JsonToken.StartObject)
                {
                    reader.Read();
                    var propertyDict = new Dictionary<string, object>();

                    while (reader.TokenType != JsonToken.EndObject)
                    {
                        if (reader.TokenType != JsonToken.PropertyName)
                            throw new FormatException(
                                "Expected a property name, got: " + reader.TokenType);
                        var propertyName = reader.Value.ToString();
                        reader.Read();

                        propertyDict.Add(propertyName, reader.Value);
                        // For a primitive value Skip does not move and the following Read reaches
                        // the next name; for a nested value Skip moves to its end first.
                        reader.Skip();
                        reader.Read();
                    }

                    // Only Handle is used, and it is resolved in the working database because no
                    // Database is passed.
                    return propertyDict.ContainsKey("Handle") ? propertyDict["Handle"].ToString().ToObjectId() : ObjectId.Null;
                }
            }
            else if (objectType == typeof(Point3d))
            {
                if (reader.TokenType == JsonToken.StartObject)
                    return reader.ReadPoint3d();
            }
            else
            {
                if (reader.TokenType == JsonToken.StartArray)
                {
                    var array = JToken.Load(reader);
                    var list  = array.ToObject<List<string>>();
                }
                else
                {
                    JValue jValue = new JValue(reader.Value);

                    // read the "real" value
                    switch (reader.TokenType)
                    {
                        case JsonToken.Boolean:
                            break;
                        case JsonToken.Date:
                            break;
                        case JsonToken.Float:
                            break;
                        case JsonToken.Integer:
                            int o = (int)jValue;
                            break;
                        case JsonToken.String:
                            break;
                        default:
                            break;
                    }
                }
            }

            // Other shapes are read as a wrapper object whose value property holds the actual
            // TValue.
            DTO dto = serializer.Deserialize<DTO>(reader);
            object   obj = ret == null ? dto?.GetValue() : ret;

            return obj;
        }

        class DTO
        {
            /// <summary>
            /// Because NoConverter reports CanRead and CanWrite as false, Json.NET handles this
            /// property by default rules and does not re-enter the outer converter.
            /// </summary>
            [JsonConverter(typeof(NoConverter))]
            public TValue value { get; set; }

            public object GetValue()
            {
                return value;
            }

            public DTO()
            {
            }
        }
    }

    public class NoConverter : JsonConverter

    {

        public override bool CanConvert(Type objectType)

        {

            // Never claiming a type means listing it in Converters has no effect; it only acts
            // when attached by attribute.
            return false;

        }



        public override bool CanRead

        {

            get { return false; }

        }



        public override object ReadJson(JsonReader reader, Type objectType,

                         object existingValue, JsonSerializer serializer)

        {

            throw new NotSupportedException("NoConverter does not read.");

        }



        public override bool CanWrite

        {

            get { return false; }

        }



        public override void WriteJson(JsonWriter writer, object value,

                                  JsonSerializer serializer)

        {

            throw new NotSupportedException("NoConverter does not write.");

        }

    }
}
