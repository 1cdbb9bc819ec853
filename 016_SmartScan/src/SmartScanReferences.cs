/*
 * Defines enums that cross to the COM control as int values. Each member's implicit number,
 * counting from 0 in declaration order, is what the control sees, so reordering or inserting
 * members changes those values.
 */
using System;
using System.Runtime.InteropServices;
using System.Security.Permissions;
namespace SmartScan
{
    [Guid("75C8D444-0C5E-48B9-B7DD-F89D8398C716")]
    public enum TxActiveFormBorderStyle
    {
        afbNone,
        afbSingle,
        afbSunken,
        afbRaised
    }
    [Guid("D45148F7-B70B-4EB8-9733-B32F91006002")]
    public enum TxMouseButton
    {
        mbLeft,
        mbRight,
        mbMiddle
    }
    [Guid("797B3187-58E3-4050-A086-6BC5C5589ED1")]
    public enum TxPrintScale
    {
        poNone,
        poProportional,
        poPrintToFit
    }
}
