/*
 * Declares interop types for a network device SDK: an exception carrying a native error code, a
 * packed 32-bit date-time, and two fixed-size structs for rights and user groups. NETDEVTIME keeps
 * all six fields in one uint and reads or writes each through shift-and-mask properties, so its
 * 4-byte layout matches the native value.
 */
using System;
using System.Runtime.InteropServices;
namespace VelsaTo.Common.SDK.DAHUA
{
    /// <summary>
    /// 自定义异常
    /// </summary>
    public class NETClientExcetion : Exception
    {
        /// <summary>
        /// 错误码
        /// </summary>
        public int ErrorCode { private set; get; }
        /// <summary>
        /// 错误信息
        /// </summary>
        public new string Message { private set; get; }
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="errorCode"></param>
        /// <param name="message"></param>
        public NETClientExcetion(int errorCode, string message) : base(message)
        {
            this.ErrorCode = errorCode;
            // Hides the base Exception.Message rather than overriding it, so the message is also
            // passed to the base constructor for a handler that holds this as Exception.
            this.Message = message;
        }
    }
    /// <summary>
    /// Bit layout: second in bits 0-5, minute 6-11, hour 12-16, day 17-21, month 22-25, and year
    /// 26-31 as an offset from 2000, so years run from 2000 to 2063.
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Size = 4)]
    public struct NETDEVTIME
    {
        [FieldOffset(0)]
        private uint _value;

        public UInt32 Second
        {
            get
            {
                return (_value & 0x3f);
            }
            set
            {
                // Each setter masks the new value to its field width and keeps the other bits, so
                // Second = 70 stores 70 & 0x3F = 6.
                _value = (UInt32)((value & 0x3f) | (_value & 0xffffffc0));
            }
        }
        public UInt32 Minute
        {
            get
            {
                return ((_value >> 6) & 0x3f);
            }
            set
            {
                _value = (UInt32)(((value & 0x3f) << 6) | (_value & 0xfffff03f));
            }
        }
        public UInt32 Hour
        {
            get
            {
                return ((_value >> 12) & 0x1f);
            }
            set
            {
                _value = (UInt32)(((value & 0x1f) << 12) | (_value & 0xfffe0fff));
            }
        }
        public UInt32 Day
        {
            get
            {
                return ((_value >> 17) & 0x1f);
            }
            set
            {
                _value = (UInt32)(((value & 0x1f) << 17) | (_value & 0xffc1ffff));
            }
        }
        public UInt32 Month
        {
            get
            {
                return ((_value >> 22) & 0xf);
            }
            set
            {
                _value = (UInt32)(((value & 0xf) << 22) | (_value & 0xfc3fffff));
            }
        }
        public UInt32 Year
        {
            get
            {
                return (((_value >> 26) & 0x3f) + 2000);
            }
            set
            {
                // Subtracting 2000 wraps for earlier years: 1999 becomes 0xFFFFFFFF, which masks
                // to 63 and reads back as 2063.
                _value = (UInt32)(((value - 2000) & 0x3f) << 26) | (_value & (0x3ffffff));
            }
        }
        public override string ToString()
        {
            // Every part is zero-padded, so month 5 prints as 05 and year 2007 as 2007.
            return $"{Year.ToString("D4")}-{Month.ToString("D2")}-{Day.ToString("D2")} {Hour.ToString("D2")}:{Minute.ToString("D2")}:{Second.ToString("D2")}";
        }
    }

    /// <summary>
    /// No StructLayout is given, so the default sequential layout applies. The ByValTStr fields
    /// marshal as fixed 32-character inline buffers, and ToString returns name so lists show it.
    /// </summary>
    public struct NET_OPR_RIGHT_NEW
    {
        public uint dwSize;
        public uint dwID;		/* 权限ID号 */
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
        public string name;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
        public string memo;
        public override string ToString()
        {
            return this.name;
        }
    }

    public struct NET_USER_GROUP_INFO_EX2
    {
        public uint dwSize;
        public uint dwID;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)]
        public string name;
        public uint dwRightNum;		 //    权限的数量 
        /// <summary>
        /// SizeConst 1024 marshals rights as an inline array of 1024 uints, so the struct's native
        /// size is fixed whatever dwRightNum holds.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 1024)]
        public uint[] rights;		 //    32*32=1024
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
        public string memo;
        public override string ToString()
        {
            return this.name;
        }
    }
}
