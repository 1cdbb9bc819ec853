/*
 * Launches helper programs in the background. Run starts any paths listed in exeList, then every
 * executable in the application folder named Project.*Service.exe, each through the shell with the
 * runas verb and a hidden window. Launch failures are only logged, and each process handle is
 * released right after start rather than waited on. CloseProjectService starts
 * KillAllProjectCMD.exe from the same folder, if present.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using VelsaTo.Common;

namespace VelsaTo.infrastructure
{
    public class RunAllProjectService
    {
        /// <summary>
        /// Extra executables for Run to start first; StartRunOneProjectCMD resolves relative
        /// entries.
        /// </summary>
        private static  List<string> exeList = new  List<string>();

        public static void Run()
        {
            if (exeList.Any())
            {
                foreach (string s in exeList)
                {
                    StartRunOneProjectCMD(s);
                }
            }

            AutoRunExe();
        }


        /// <summary>
        /// 自动查找目录中名字匹配规则的程序自动运行
        /// </summary> 
        private static void AutoRunExe()
        {
            var dirPrint = AppDomain.CurrentDomain.BaseDirectory;
            string[] exePrint = Directory.GetFiles(dirPrint, "*.exe");
            if (exePrint.Length == 0)
            {
                return;
            }
            foreach (string one in exePrint)
            {
                //查找最后一个\左边的都去掉
                int iLast = one.LastIndexOf("\\");
                // Cuts at the last backslash, or at the last slash if there is none; a path with
                // neither is skipped.
                if (iLast < 0)
                {
                    iLast = one.LastIndexOf("/");
                }

                if (iLast < 0)
                {
                    continue;
                }
                // Substring keeps the separator, so the trims strip it; for example,
                // C:\app\Project.Scan.Service.exe becomes Project.Scan.Service.exe.
                var tmpFile = one.Substring(iLast)?.Trim().Trim(new char[] { '\\' }).Trim(new char[] { '/' }).Trim();
                if (string.IsNullOrEmpty(tmpFile) )
                {
                    continue;
                }
                // Both the prefix and suffix tests are case-insensitive, so project.x.service.EXE
                // also matches.
                if (!tmpFile.ToUpperInvariant().StartsWith("Project.".ToUpperInvariant()))
                {
                    continue;
                }
                if (!tmpFile.ToUpperInvariant().EndsWith("Service.exe".ToUpperInvariant()))
                {
                    continue;
                }
                StartRunOneProjectCMD(one);
            }
        }

        /// <summary>
        /// 运行外部的Exe
        /// </summary>
        /// <param name="pathAndExe"></param>
        /// <param name="arguments"></param>
        /// <param name="useShellExecute"></param>
        private static void StartRunOneProjectCMD(string pathAndExe,string arguments = null, bool useShellExecute = true)
        {
            try
            {
                // A path without a drive colon is treated as relative to the application folder.
                if (!pathAndExe.Contains(":"))
                {
                    pathAndExe = AppDomain.CurrentDomain.BaseDirectory + pathAndExe;
                }

                Process p = new Process();
                p.StartInfo.FileName = pathAndExe;
                p.StartInfo.Arguments = arguments;
                p.StartInfo.UseShellExecute = useShellExecute;
                p.StartInfo.CreateNoWindow = true;
                // With shell execute on, runas asks Windows to start the program elevated.
                p.StartInfo.Verb = "runas";
                p.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                p.Start();
                // Close releases only this handle; the started program keeps running.
                p.Close();
                p.Dispose();
            }
            catch (Exception err)
            {
                MyLog.Log(string.Format("初始化插件程序[{0}]失败：", pathAndExe) + err.Message, err);
            }
        }

        /// <summary>
        /// 打印客户端程序关闭前，先关闭关联项目服务项目
        /// </summary>
        public static void CloseProjectService()
        {
            try
            {
                var pathAndExe = AppDomain.CurrentDomain.BaseDirectory + "KillAllProjectCMD.exe";
                // If the kill helper is absent there is nothing to stop, and this is not treated
                // as an error.
                if (!File.Exists(pathAndExe))
                {
                    return;
                }
                Process p = new Process();
                p.StartInfo.FileName = pathAndExe;
                p.StartInfo.UseShellExecute = true;
                p.StartInfo.CreateNoWindow = true;
                p.StartInfo.Verb = "runas";
                p.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                p.Start();
                p.Close();
                p.Dispose();
            }
            catch (Exception err)
            {
                MyLog.Log("关闭程序时关闭插件服务失败："+ err.Message, err);
            }
        }
    }
}
