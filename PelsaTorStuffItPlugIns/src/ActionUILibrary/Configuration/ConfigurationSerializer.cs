/*
 * Writes an object to an XML file and reads one back with XmlSerializer for a given runtime type,
 * so a round trip needs the same Type in both calls. Both methods catch every exception, pass it
 * to GlobalDS.DebugException and signal failure through their return value instead of throwing.
 */
namespace PelsaTor.StuffItPlugIns.ActionUILibrary.Configuration
{
    using System;
    using System.IO;
    using System.Xml.Serialization;

    public class ConfigurationSerializer
    {
        public static bool SaveConfiguration(Type objectType, object objectData, string xmlFile)
        {
            bool saved = true;
            try
            {
                // The writer creates or overwrites xmlFile, and the using block closes it even if
                // serialization throws.
                using (StreamWriter writer = new StreamWriter(xmlFile))
                {
                    XmlSerializer serializer = new XmlSerializer(objectType);
                    serializer.Serialize(writer, objectData);
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged and not rethrown to the caller, who gets false.
                saved = false;
                GlobalDS.DebugException(ex);
            }
            return saved;
        }

        internal static object LoadConfiguration(Type objectType, string xmlFile)
        {
            StreamReader reader = null;
            object deserialized;
            try
            {
                reader = new StreamReader(xmlFile);
                XmlSerializer serializer = new XmlSerializer(objectType);
                deserialized = serializer.Deserialize(reader);
            }
            catch (Exception ex)
            {
                deserialized = null;
                GlobalDS.DebugException(ex);
            }

            // Closing comes after the catch so the reader is released even when Deserialize threw;
            // a failed close also turns the result into null.
            if (reader != null)
            {
                try
                {
                    reader.Close();
                }
                catch (Exception ex)
                {
                    deserialized = null;
                    GlobalDS.DebugException(ex);
                }
            }
            return deserialized;
        }
    }
}
