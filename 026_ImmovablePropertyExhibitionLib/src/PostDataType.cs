/*
 * Enumerates three kinds of posted data: string, byte, or file path, with String as zero.
 */
using System;

namespace ImmovablePropertyExhibitionLib
{
    public enum PostDataType
    {
        String = 0,
        Byte = 1,
        FilePath = 2,
    }
}
