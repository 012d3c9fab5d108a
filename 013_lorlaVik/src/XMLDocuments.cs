/*
 * Converts objects to and from XML text with XmlSerializer and logs the steps through EDs.Princ.
 * The generic helpers all route to Parse(string, Type). Parse rejects short input, attaches
 * logging handlers, and deserializes. It then logs the result serialized back to XML with ToXML.
 * On failure it logs the type, message and input, then returns null. Every member is private.
 */
using System;
using System.Xml.Serialization;
using System.IO;
using System.Text;
using System.Windows;
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik.AutoCad;

namespace lorlaVik
{
    public static class XMLDocuments
    {
        private const bool debug = true;
        private static String ToXML(this object objectInstance)
        {
            if (objectInstance == null) return "";
            // The serializer is built from the runtime type, so members of a derived class are
            // written too.
            XmlSerializer serializer = new XmlSerializer(objectInstance.GetType());
            StringBuilder sb = new StringBuilder();


            using (TextWriter writer = new StringWriter(sb))
            {
                serializer.Serialize(writer, objectInstance);

            }

            return sb.ToString();
        }
        /// <summary>
        /// Only the static type T is used; the value of obj is ignored.
        /// </summary>
        private static T FromXML<T>(this T obj, String str)
        {
            return Parse<T>(str);
        }
        private static T ToObject<T>(this String objectData)
        {
            return (T)Parse(objectData, typeof(T));
        }
        private static T Parse<T>(this String objectData)
        {
            return (T)Parse(objectData, typeof(T));
        }
        private static object Parse(this String objectData, Type type)
        {
            // Text under 10 characters counts as no data. For example, "<a/>" has 4 characters and
            // returns null without any attempt to deserialize.
            if (objectData == null || objectData == "" || objectData.Length < 10) return null;

            XmlSerializer serializer = new XmlSerializer(type);
            // These handlers only log the event name. Unknown content is skipped, and
            // deserialization continues.
            serializer.UnknownAttribute += new XmlAttributeEventHandler(Serializer_UnknownAttribute);
            serializer.UnknownElement += new XmlElementEventHandler(Serializer_UnknownElement);
            serializer.UnknownNode += new XmlNodeEventHandler(Serializer_UnknownNode);
            serializer.UnreferencedObject += new UnreferencedObjectEventHandler(Serializer_UnreferencedObject);

            object result;

            lorlaVik.AutoCad.EDs.Princ("XMLs.Parse type=" + type, "");

            try
            {
                using (TextReader reader = new StringReader(objectData))
                {
                    result = serializer.Deserialize(reader);
                    if (result != null)
                        lorlaVik.AutoCad.EDs.Princ("XMLs.Parse result=\n" + result.ToXML(), "");
                    return result;
                }

            }
            catch (SystemException ex)
            {
                lorlaVik.AutoCad.EDs.Princ("XMLs.Parse error=\n" + type + "\n" + ex.Message + "\n" + objectData + "\n-----------\n", "");
            }

            return null;
        }
        private static void Serializer_UnknownElement(object sender, XmlElementEventArgs e)
        {
            lorlaVik.AutoCad.EDs.Princ("Serializer_UnknownElement", "");
        }
        private static void Serializer_UnknownNode(object sender, XmlNodeEventArgs e)
        {
            lorlaVik.AutoCad.EDs.Princ("Serializer_UnknownNode", "");
        }
        private static void Serializer_UnknownAttribute(object sender, XmlAttributeEventArgs e)
        {
            lorlaVik.AutoCad.EDs.Princ("Serializer_UnknownAttribute", "");
        }
        private static void Serializer_UnreferencedObject(object sender, UnreferencedObjectEventArgs e)
        {
            lorlaVik.AutoCad.EDs.Princ("Serializer_UnreferencedObject", "");
        }
    }
}
