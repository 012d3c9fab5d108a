/*
 * Builds an ElementData from a JSON object by loading it as a JsonDocument and copying each known
 * property, matched by exact case-sensitive name, into a fresh instance; absent properties keep
 * their defaults. Nested Points arrays and a TaperParams object are rebuilt the same way into
 * PointData and TaperParamData. Only reading is supported, and writing throws.
 */
using System;
using System.Collections.Generic;
using System.Text.Json;
using System.Text.Json.Serialization;

namespace lanroRia
{
    public class SafeElementDataConverter : JsonConverter<ElementData>
    {
        /// <summary>
        /// ParseValue reads the entire current value from the reader, so the reader ends past it as
        /// the serializer requires. Properties not named below are ignored.
        /// </summary>
        public override ElementData Read(ref Utf8JsonReader reader, Type typeToConvert, JsonSerializerOptions options)
        {
            var result = new ElementData();

            // The using block disposes the document and returns its pooled buffers, so every value
            // is copied into result before the block ends.
            using (JsonDocument doc = JsonDocument.ParseValue(ref reader))
            {
                JsonElement root = doc.RootElement;

                // 直接读取完整的 Json 数据，读不到的字段保持储存类的默认值。
                if (root.TryGetProperty("Type", out var typeJson) && typeJson.ValueKind == JsonValueKind.String)
                    result.Type = typeJson.GetString();

                // Strings are taken only when the JSON kind is String, so a null or numeric Type
                // or Name leaves the default instead of throwing.
                if (root.TryGetProperty("Name", out var nameJson) && nameJson.ValueKind == JsonValueKind.String)
                    result.Name = nameJson.GetString();

                // Numeric fields have no kind check. GetDouble throws InvalidOperationException
                // when the value is not a JSON number, for example "B": "12" or "B": null, and
                // that ends the whole read.
                if (root.TryGetProperty("B", out var bJson))
                    result.B = bJson.GetDouble();

                if (root.TryGetProperty("H", out var hJson))
                    result.H = hJson.GetDouble();

                if (root.TryGetProperty("L", out var lJson))
                    result.L = lJson.GetDouble();

                if (root.TryGetProperty("Z_Length", out var zLengthJson))
                    result.Z_Length = zLengthJson.GetDouble();

                if (root.TryGetProperty("X", out var xJson))
                    result.X = xJson.GetDouble();

                if (root.TryGetProperty("Y", out var yJson))
                    result.Y = yJson.GetDouble();

                if (root.TryGetProperty("Z", out var zJson))
                    result.Z = zJson.GetDouble();

                if (root.TryGetProperty("X1", out var x1Json))
                    result.X1 = x1Json.GetDouble();

                if (root.TryGetProperty("Y1", out var y1Json))
                    result.Y1 = y1Json.GetDouble();

                if (root.TryGetProperty("X2", out var x2Json))
                    result.X2 = x2Json.GetDouble();

                if (root.TryGetProperty("Y2", out var y2Json))
                    result.Y2 = y2Json.GetDouble();

                if (root.TryGetProperty("Thickness", out var thicknessJson))
                    result.Thickness = thicknessJson.GetDouble();

                if (root.TryGetProperty("Height", out var heightJson))
                    result.Height = heightJson.GetDouble();

                if (root.TryGetProperty("E", out var eJson))
                    result.E = eJson.GetDouble();

                if (root.TryGetProperty("Points", out var pointsJson) && pointsJson.ValueKind == JsonValueKind.Array)
                {
                    // A present array replaces Points with a new list, so [] gives an empty list.
                    // Entries that are not objects, such as [1, {"X": 2}], are skipped, so that
                    // example yields one point with X = 2 and a default Y.
                    result.Points = new List<PointData>();
                    foreach (var pt in pointsJson.EnumerateArray())
                    {
                        if (pt.ValueKind == JsonValueKind.Object)
                        {
                            var point = new PointData();
                            if (pt.TryGetProperty("X", out var px)) point.X = px.GetDouble();
                            if (pt.TryGetProperty("Y", out var py)) point.Y = py.GetDouble();
                            result.Points.Add(point);
                        }
                    }
                }
                
                // TaperParams is built only from a JSON object, so null or any other kind leaves
                // result.TaperParams at its default. Each nested number follows the same GetDouble
                // rule as the top-level fields.
                if (root.TryGetProperty("TaperParams", out var taperJson) && taperJson.ValueKind == JsonValueKind.Object)
                {
                    var taper = new TaperParamData();
                    if (taperJson.TryGetProperty("B1", out var b1)) taper.B1 = b1.GetDouble();
                    if (taperJson.TryGetProperty("B2", out var b2)) taper.B2 = b2.GetDouble();
                    if (taperJson.TryGetProperty("B3", out var b3)) taper.B3 = b3.GetDouble();
                    if (taperJson.TryGetProperty("L1", out var l1)) taper.L1 = l1.GetDouble();
                    if (taperJson.TryGetProperty("L2", out var l2)) taper.L2 = l2.GetDouble();
                    if (taperJson.TryGetProperty("L3", out var l3)) taper.L3 = l3.GetDouble();
                    if (taperJson.TryGetProperty("H1", out var h1)) taper.H1 = h1.GetDouble();
                    if (taperJson.TryGetProperty("H2", out var h2)) taper.H2 = h2.GetDouble();
                    if (taperJson.TryGetProperty("W", out var w)) taper.W = w.GetDouble();
                    if (taperJson.TryGetProperty("DWx", out var dwx)) taper.DWx = dwx.GetDouble();
                    if (taperJson.TryGetProperty("B", out var b)) taper.B = b.GetDouble();
                    if (taperJson.TryGetProperty("Dx", out var dx)) taper.Dx = dx.GetDouble();
                    if (taperJson.TryGetProperty("Hd", out var hd)) taper.Hd = hd.GetDouble();
                    result.TaperParams = taper;
                }
                
            }
            return result;
        }

        /// <summary>
        /// Any serializer call that writes an ElementData with this converter in its options raises
        /// NotSupportedException.
        /// </summary>
        public override void Write(Utf8JsonWriter writer, ElementData value, JsonSerializerOptions options)
        {
            throw new NotSupportedException("Writing ElementData is not supported.");
        }
    }
}
