/*
 * Enumerates two cookie result forms, string or cookie collection, with String as the zero
 * default.
 */
using System;

namespace ImmovablePropertyExhibitionLib
{
    public enum ResultCookieType
    {
        String = 0,
        CookieCollection = 1,
    }
}
