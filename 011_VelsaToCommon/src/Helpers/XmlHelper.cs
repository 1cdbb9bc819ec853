/*
 * Writes any object to an XML file with XmlSerializer and reads one back as T; Serialize creates
 * the directory when needed and overwrites an existing file.
 */
using System.IO;
using System.Xml.Serialization;

namespace VelsaTo.Common.Helpers
{
    public class XmlHelper
    {
        public static void Serialize(string path, object data)
        {
            string dirPath = Path.GetDirectoryName(path);

            if (!Directory.Exists(dirPath))
            {
                Directory.CreateDirectory(dirPath);
            }

            FileInfo fi = new FileInfo(path);
            Stream stream;
            if (!fi.Exists)
            {
                stream = fi.Create();
            }
            else
            {
                // Truncate empties an existing file first, so a shorter document does not leave
                // the tail of the old one behind.
                stream = fi.Open(FileMode.Truncate, FileAccess.Write);
            }

            using (stream)
            {
                XmlSerializer xml = new XmlSerializer(data.GetType());
                xml.Serialize(stream, data);
            }
        }

        //反序列xml文件
        public static T Deserialize<T>(string path) where T : new()
        {
            Stream stream = File.Open(path, FileMode.Open);

            using (stream)
            {
                XmlSerializer xml = new XmlSerializer(typeof(T));

                T data = (T)xml.Deserialize(stream);

                return data;
            }
        }
    }
}
