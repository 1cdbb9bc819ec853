using System;

namespace DalteTia
{
    public sealed class modOutputLog
    {
        public static void OutputLog(object objSQL = null)
        {
            // A null objSQL returns at once. Only string and string[] are told apart, and other
            // types fall through.
            if (objSQL == null)
            {
                return;
            }
            else if (objSQL is string)
            {
            }
            else if (objSQL is string[])
            {
                for (int i = 0; i <= ((string[])objSQL).Length - 1; i++)
                {
                }
            }
        }

        public static void OutputLog(ref string msg, object objSQL = null)
        {
            OutputLog(objSQL);
        }

        public static void OutputLog(ref Exception ex, object objSQL = null)
        {
            OutputLog(objSQL);
        }

        public static void OutputLog(string strModule, Exception e)
        {
            try
            {
                string msg = "错误信息： " + e + "\r\n\r\n" + "模块名称： " + strModule + "\r\n" + "方法名称： " + e.TargetSite.Name + "\r\n\r\n";
            }
            catch
            {
            }
        }

        public static void OutputLog(string strModule, Exception e, object objSQL)
        {
            // The error details are handled before objSQL.
            OutputLog(strModule, e);
            OutputLog(objSQL);
        }

        public static void OutputLog(LogModule.YWMessage sYWError)
        {
            // sYWError is a copy of the caller's struct, so anything written through this ref
            // stays in the copy.
            OutputLog(ref sYWError.Message);
        }
    }
}
