/*
 * Reads an eight-byte serial from a key through the native FT_ND_API.dll and returns it as an
 * upper-case hex string with keytype 21. ReadKeyExt creates a context, opens the device, fetches
 * the serial property, formats it, then closes the device and deletes the context. Any non-zero
 * status stops the read with a message in m_lastError. The caller's KeyInfo is replaced only on
 * success, and the outcome is also stored in the isSucess field.
 */
using VelsaTo.Common;
using VelsaTo.Common.Models;
using static DalteTia.LogModule;
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace VelsaTo.Common.ReadKey
{
    public class Epass1000ndReaderImp : IKeyReader
    {
        private YWMessage m_lastError;

        /// <summary>
        /// All imports use stdcall and return a uint status; ReadKeyExt treats 0 as success and any
        /// other value as failure.
        /// </summary>
        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern uint epas_CreateContext(out IntPtr hContextHandle, uint ulFlags, uint ulApiVersion);

        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern uint epas_OpenDevice(IntPtr hContextHandle, uint ulQueryType, IntPtr pQueryData);

        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern uint epas_GetProperty(IntPtr hContextHandle, uint ulFlags, IntPtr pRefData, byte[] pPropData, uint ulPropSize);

        /// <summary>
        /// Sequential layout keeps the fields in declaration order, so their order and widths
        /// (uint, byte, int) must match the native file-info structure that epas_GetFileInfo and
        /// epas_OpenFile take by ref.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct WFileInfo
        {
            public uint lID;

            public uint lFlags;

            public uint lFileSize;

            public byte ucFileType;

            public byte ucReadAccess;

            public byte ucWriteAccess;

            public byte ucDeleteAccess;

            public byte ucCryptAccess;

            public byte ucReserved1;

            public byte ucReserved12;

            public byte ucReserved13;

            public int ucReserved14;

            public int ucReserved15;

            public byte ucGrantedAccess;

            public byte ucReserved2;

            public byte ucReserved22;

            public byte ucReserved23;

            public int ucReserved24;

            public int ucReserved25;

            public int ucReserved26;

            public int ucReserved27;
        }

        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern uint epas_ChangeDir(IntPtr hContextHandle, uint ulFlags, uint ulDirID, string pucDirName);

        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern uint epas_GetFileInfo(IntPtr hContextHandle, uint ulFlags, uint ulID, string pucName, ref WFileInfo pFileInfo, uint ulFileInfoSize);

        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern uint epas_OpenFile(IntPtr hContextHandle, uint ulFlags, uint ulFileID, ref WFileInfo pFileInfo, uint ulSizeOfFileInfo);

        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern uint epas_Read(IntPtr hContextHandle, uint ulFlags, uint ulOffset, byte[] pucBuffer, uint ulBytesToRead, out uint pulBytesRead);

        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern uint epas_CloseFile(IntPtr hContextHandle);

        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern uint epas_CloseDevice(IntPtr hContextHandle);

        [DllImport("FT_ND_API.dll", CallingConvention = CallingConvention.StdCall)]
        public static extern uint epas_DeleteContext(IntPtr hContextHandle);

        public YWMessage LastError => m_lastError;

        public bool ReadKeyExt(ref KeyInfo keyInfo)
        {
            try
            {
                // Results go into a fresh KeyInfo and are copied to keyInfo only at the end, so a
                // failed read leaves the caller's object unchanged.
                KeyInfo pInfo = new KeyInfo();
                IntPtr hContextHandle = IntPtr.Zero;
                uint ret = 0u;
                byte[] pucBuffer = new byte[32];
                byte[] pucBuffer2 = new byte[128];
                // The context handle comes back through the out parameter and is the first
                // argument of every later call.
                ret = epas_CreateContext(out hContextHandle, 0u, 256u);
                if (0u != ret)
                {
                    m_lastError.Message = "访问epass1000 api失败";
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = DalteTia.LogModule.消息类型.参数错误;
                    isSucess = false;
                    return isSucess;
                }

                // A non-zero status here is reported to the user as no key being plugged in.
                ret = epas_OpenDevice(hContextHandle, 1u, IntPtr.Zero);
                if (0u != ret)
                {
                    m_lastError.Message = "打开设备失败，请检查是否插key";
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = DalteTia.LogModule.消息类型.参数错误;
                    isSucess = false;
                    return isSucess;
                }
                uint i2 = 0u;
                while ((int)i2 < 32)
                {
                    pucBuffer[(int)i2] = 0;
                    i2++;
                }

                // Asks for 8 bytes into the 32-byte buffer; only those first 8 bytes are formatted
                // below.
                ret = epas_GetProperty(hContextHandle, 7u, IntPtr.Zero, pucBuffer, 8u);
                if (0u != ret)
                {
                    m_lastError.Message = "读取epass1000 失败";
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = DalteTia.LogModule.消息类型.参数错误;
                    isSucess = false;
                    return isSucess;
                }
                StringBuilder stringBuilder = new StringBuilder();
                // Walks the 8 bytes from index 7 down to 0 and appends each as hex with no leading
                // zero. Bytes 01 02 03 04 05 06 07 0A give "A7654321", so the result can be
                // shorter than 16 characters.
                i2 = 8u;
                while (i2 != 0)
                {
                    stringBuilder.Append(Convert.ToString(pucBuffer[(int)i2 - 1], 16).ToUpper());
                    i2--;
                }
                string text = stringBuilder.ToString();
                if (string.IsNullOrEmpty(text))
                {
                    m_lastError.Message = "读取 epass1000 序列码为空";
                    m_lastError.DetailMsg = m_lastError.Message;
                    m_lastError.Type = DalteTia.LogModule.消息类型.参数错误;
                    isSucess = false;
                    return isSucess;
                }
                pInfo.num = text;
                pInfo.keytype = "21";
                // The device is closed before the context that opened it is deleted.
                epas_CloseDevice(hContextHandle);
                epas_DeleteContext(hContextHandle);
                pInfo.application = "";
                keyInfo = pInfo;
                isSucess = true;
                return isSucess;

            }
            catch (Exception ex)
            {
                // A missing DLL or entry point surfaces here as an exception, not as a status
                // code.
                m_lastError.Message = "读key出现异常：" + ex.Message;
                m_lastError.DetailMsg = ex.ToString();
                m_lastError.Type = DalteTia.LogModule.消息类型.一般错误;
                return false;
            }
        }

        /// <summary>
        /// Set on every non-exception path just before it is returned.
        /// </summary>
        private bool isSucess = true;

    }
}
