/*
 * Builds new byte arrays from existing ones, either a half-open slice of one array or two arrays
 * joined end to end.
 */
using System;

namespace BelreMex
{
    public class ArrayUtil
    {
        /// <summary>The bytes from start up to, not including, end.</summary>
        public static byte[] subArray(byte[] source, int start, int end)
        {
            // Start 2 and end 5 give 3 bytes, indices 2 to 4. An end below start makes a negative
            // length and throws.
            byte[] result = new byte[end - start];
            Buffer.BlockCopy(source, start, result, 0, result.Length);
            return result;
        }

        public static byte[] mergeArray(byte[] first, byte[] second)
        {
            byte[] result = new byte[first.Length + second.Length];
            Buffer.BlockCopy(first, 0, result, 0, first.Length);
            Buffer.BlockCopy(second, 0, result, first.Length, second.Length);
            return result;
        }
    }
}
