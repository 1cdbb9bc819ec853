/*
 * Reads and writes length-prefixed messages on standard input and output, where each message is a
 * four-byte length followed by that many UTF-8 bytes.
 */
using System;
using System.Text;
using System.IO;

namespace VelsaTo.infrastructure
{
    public class GoogleExchange
    {

        #region 输入流
        public static string OpenStandardStreamIn()
        {
            Stream stdin = Console.OpenStandardInput();
            int length = 0;
            byte[] bytes = new byte[4];
            string input;

            try
            {// get length
                // If this read throws, bytes stays zero, the length is 0 and an empty string is
                // returned.
                stdin.Read(bytes, 0, 4);
            }
            catch (Exception ex)
            {
            }

            // BitConverter uses the machine's byte order, which on little-endian hardware matches
            // the low-byte-first writes in OpenStandardStreamOut.
            length = BitConverter.ToInt32(bytes, 0);

            input = "";
            if (length > 0)
            {
                using (MemoryStream ms = new MemoryStream())
                {
                    // Reads in chunks of at most 4096 bytes until length is used up or the stream
                    // ends; for example, a length of 10000 reads 4096, 4096 and 1808.
                    byte[] buffer = new byte[Math.Min(length, 4096)];
                    int remaining = length;
                    int read;
                    while (remaining > 0 && (read = stdin.Read(buffer, 0, Math.Min(buffer.Length, remaining))) > 0)
                    {
                        ms.Write(buffer, 0, read);
                        remaining -= read;
                    }
                    input = Encoding.UTF8.GetString(ms.ToArray());
                }
            }

            stdin.Close();
            stdin.Dispose();
            return input;
        }
        #endregion

        #region 输出流
        public static void OpenStandardStreamOut(string stringData)
        {
            // The payload becomes the value of a text field in a one-field JSON object.
            string inputsc = "{\"text\":\"" + stringData + "\"}";
            byte[] bytes = Encoding.UTF8.GetBytes(inputsc);
            int length = bytes.Length;
            Stream stdout = Console.OpenStandardOutput();

            // The length is written low byte first, so 300 becomes 2C 01 00 00.
            stdout.WriteByte((byte)((length >> 0) & 0xFF));
            stdout.WriteByte((byte)((length >> 8) & 0xFF));
            stdout.WriteByte((byte)((length >> 16) & 0xFF));
            stdout.WriteByte((byte)((length >> 24) & 0xFF));
            stdout.Write(bytes, 0, bytes.Length);
            stdout.Flush();

            stdout.Close();
            stdout.Dispose();


        }
        #endregion



    }
}
