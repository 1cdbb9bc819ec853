/*
 * Keeps one shared writer for Applog.txt and flushes after every write. Plain messages get the
 * current time prefixed, while exceptions are written as a block naming the module and the
 * throwing method.
 */
using System;
using System.Diagnostics;

namespace DalteTia {
    public class ApplicationLog {
        public static readonly ApplicationLog Instance = new ApplicationLog();
        private readonly TextWriterTraceListener aTextWriterTraceListener;

        private ApplicationLog() {
            this.aTextWriterTraceListener = new TextWriterTraceListener("Applog.txt");
        }

        public void OutputLog(string strMessage) {
            this.aTextWriterTraceListener.WriteLine(DateTime.Now + strMessage);
            this.aTextWriterTraceListener.Flush();
        }

        public void OutputLog(string strModule, Exception e) {
            try {
                // If e or its TargetSite is null, building this text throws, and the empty catch
                // drops the entry.
                string str = "错误信息： " + e + "\r\n\r\n" + "模块名称： " + strModule + "\r\n" + "方法名称： " + e.TargetSite.Name + "\r\n\r\n";
                this.aTextWriterTraceListener.WriteLine(str);
                this.aTextWriterTraceListener.Flush();
            } catch {
            }
        }
    }
}
