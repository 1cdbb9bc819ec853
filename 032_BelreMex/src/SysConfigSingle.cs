/*
 * Reads settings from a key=value properties file held open in one lazily created static instance.
 * getSysConfigInfo rescans the file for each key and falls back to fixed defaults, and close
 * releases the file and clears the instance so a later getInstance reopens it.
 */
using System;
using System.IO;

namespace BelreMex
{
    class SysConfigSingle
    {

        public static SysConfigSingle single = null;

        public StreamReader sr = null;

        public SysConfigSingle()
        {
            try
            {
                // The relative path resolves against the current directory; if opening fails the
                // exception is printed and sr stays null, so lookups return only the built-in
                // defaults.
                sr = new StreamReader("PDFClientSysConfig.properties");
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
            }
        }

        public void close()
        {
            if (sr != null)
            {
                try
                {
                    sr.Close();
                    sr = null;
                    // single is cleared only when a reader was open, so an instance whose file
                    // never opened is kept and returned again by getInstance.
                    single = null;
                }
                catch (Exception e)
                {
                    Console.WriteLine(e.ToString());
                }
            }
        }

        public static SysConfigSingle getInstance()
        {
            if (single == null)
            {
                single = new SysConfigSingle();
            }

            return single;
        }
        /**
         * 获得配置信息。* @param key key信息
         * @return value Value.
         */

        public string getSysConfigInfo(string key)
        {
            string value = String.Empty;

            String strLine = String.Empty;

            if (sr != null)
            {
                // The shared reader is left wherever the previous lookup stopped, so rewinding the
                // stream and dropping buffered text makes each call scan from the first line.
                sr.BaseStream.Seek(0, SeekOrigin.End);
                sr.BaseStream.Seek(0, SeekOrigin.Begin);
                sr.DiscardBufferedData();

                while ((strLine = sr.ReadLine()) != null)
                {
                    if (strLine.IndexOf('=') != -1)
                    {
                        // Only the key part is trimmed and the match is case-sensitive; the first
                        // matching line wins and the value keeps its spaces, so "maxFileSize =
                        // 200" returns " 200".
                        if (strLine.Substring(0, strLine.IndexOf('=')).Trim().Equals(key))
                        {
                            return strLine.Substring(strLine.IndexOf('=') + 1);
                        }
                    }
                }
                // A key the file lacks falls back to the built-in defaults below.
            }
            // A null key never matches in the loop but throws here; a key absent from both the
            // file and this list returns String.Empty.
            if (key.Equals("maxFileSize"))
            {
                return "100";
            }
            else if (key.Equals("barcodeMaxSize"))
            {
                return "40000";
            }
            else if (key.Equals("commonsMaxStringSize"))
            {
                return "20000";
            }
            else if (key.Equals("commonsMaxNumSize"))
            {
                return "100";
            }
            else if (key.Equals("maxEncryptPackageSize"))
            {
                return "20";
            }
            else if (key.Equals("maxAnyWriteFileSize"))
            {
                return "10";
            }
            else if (key.Equals("maxAnyWriteBatchSize"))
            {
                return "10";
            }
            else if (key.Equals("maxFileNum"))
            {
                return "10"; //批量任意区域的文件个数，限制为10      
            }
            else if (key.Equals("maxImageFileSize"))
            {
                return "30"; //生成图片最大限制30M     
            }
            else if (key.Equals("maxSealText"))
            {
                value = "10"; //乱序验证印章字符串数量
            }

            return value;
        }
    }
}
