/*
 * Static entry points that forward to ApplicationLog.Instance. The object overload logs a string,
 * or each element of a string array as its own timestamped line, and ignores null or any other
 * type. The other overloads log their main entry first, then that optional extra object.
 */
using System;

namespace DalteTia
{
    public sealed class modOutputLog
    {
        public static void OutputLog(object objSQL = null)
        {
            if (objSQL == null)
            {
                return;
            }
            else if (objSQL is string)
            {
                ApplicationLog.Instance.OutputLog((string)objSQL);
            }
            else if (objSQL is string[])
            {
                for (int i = 0; i <= ((string[])objSQL).Length - 1; i++)
                {
                    ApplicationLog.Instance.OutputLog(((string[])objSQL)[i]);
                }
            }
        }

        public static void OutputLog(ref string msg, object objSQL = null)
        {
            // msg is a string, so this binds to the object overload, and a null msg writes
            // nothing.
            OutputLog(msg);
            OutputLog(objSQL);
        }

        public static void OutputLog(ref Exception ex, object objSQL = null)
        {
            OutputLog(ex == null ? null : ex.ToString());
            OutputLog(objSQL);
        }

        public static void OutputLog(string strModule, Exception e)
        {
            try
            {
                ApplicationLog.Instance.OutputLog(strModule, e);
            }
            catch
            {
            }
        }

        public static void OutputLog(string strModule, Exception e, object objSQL)
        {
            OutputLog(strModule, e);
            OutputLog(objSQL);
        }

        public static void OutputLog(LogModule.YWMessage sYWError)
        {
            // Only Message is logged, taken from the copy of the struct passed in.
            OutputLog(ref sYWError.Message);
        }
    }
}
