using System.IO;
using System.Xml.Serialization;

namespace Utils
{
    public static class SerializeUtils
    {
        /// <summary>
        /// The object as XML text, for log dumps.
        /// </summary>
        public static string SerializeToString(this object value)
        {
            using (var writer = new StringWriter())
            {
                new XmlSerializer(value.GetType()).Serialize(writer, value);
                return writer.ToString();
            }
        }
    }
}
