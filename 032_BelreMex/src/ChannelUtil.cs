using System;

namespace BelreMex
{
    /// <summary>
    /// Frame helpers for SocketClient: the length fields are 4-byte big-endian ints, the same order
    /// the DRADATIA frames use.
    /// </summary>
    public class ChannelUtil
    {
        public static byte[] intToByte(int value)
        {
            return new byte[] { (byte)(value >> 24), (byte)(value >> 16), (byte)(value >> 8), (byte)value };
        }

        public static int byteToInt(byte[] bytes)
        {
            return (bytes[0] << 24) | (bytes[1] << 16) | (bytes[2] << 8) | bytes[3];
        }

        /// <summary>A copy of the array, so the message does not share the caller's buffer.</summary>
        public static byte[] byteToByte(byte[] bytes)
        {
            byte[] copy = new byte[bytes.Length];
            Buffer.BlockCopy(bytes, 0, copy, 0, bytes.Length);
            return copy;
        }
    }
}
