/*
 * Enumerates two result forms, string or byte; String is the zero default value.
 */
using System;

namespace ImmovablePropertyExhibitionLib
{
    public enum ResultType
    {
        String = 0,
        Byte = 1,
    }
}
