/*
 * Reads a whole file into a byte array, and writes one back over any file already at the path.
 */
using System.IO;

namespace BelreMex
{
    public class ClientUtil
    {
        public static byte[] readFileToByteArray(string filePath)
        {
            return File.ReadAllBytes(filePath);
        }

        public static void writeByteArrayToFile(string filePath, byte[] bytes)
        {
            File.WriteAllBytes(filePath, bytes);
        }
    }
}
