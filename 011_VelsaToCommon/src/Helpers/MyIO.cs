/*
 * Static file-system helpers: copying and deleting folder trees, reading and writing text, bytes
 * and Base64 data, renaming, and streaming a file to the client as an HTTP download.
 * GetLocalFullPath resolves relative paths through the web server when HttpContext.Current is set,
 * and under the application base directory otherwise; SetFileReadWriteMode and IsFileReadOnly map
 * colon-free paths through the server directly. SaveBusinessHistory combines the settings service,
 * the ScanTemp folder and CopyFolder to archive scans by day and type. Failure handling differs
 * per method: some log and return false, some return false silently, and some rethrow wrapped
 * exceptions.
 */
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using System;
using System.Resources;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Web;

namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// 文件操作类
    /// </summary>
    public class MyIO
    {
        /// <summary>
        /// 复制文件夹到指定的目录
        /// </summary>
        /// <param name="strFromPath"></param>
        /// <param name="strToPath"></param>
        public static void CopyFolder(string strFromPath, string strToPath)
        {
            //如果源文件夹不存在，则创建
            if (!Directory.Exists(strFromPath))
            {
                // A missing source is created rather than reported, so the call still produces an
                // empty folder of that name under the target instead of throwing.
                Directory.CreateDirectory(strFromPath);
            }
            //取得要拷贝的文件夹名
            string strFolderName = strFromPath.Substring(strFromPath.LastIndexOf("\\") + 1, strFromPath.Length - strFromPath.LastIndexOf("\\") - 1);

            //如果目标文件夹中没有源文件夹则在目标文件夹中创建源文件夹
            if (!Directory.Exists(strToPath + "\\" + strFolderName))
            {
                // The folder name is the text after the last backslash, so copying C:\scan\A001
                // into E:\out creates E:\out\A001. A source that ends in a backslash gives an
                // empty name, and its contents then land directly in the target; only backslash
                // separators are recognised.
                Directory.CreateDirectory(strToPath + "\\" + strFolderName);
            }
            //创建数组保存源文件夹下的文件
            string[] strFiles = Directory.GetFiles(strFromPath);

            //循环拷贝文件
            for (int i = 0; i < strFiles.Length; i++)
            {
                //取得拷贝的文件名，只取文件名，地址截掉。
                string strFileName = strFiles[i].Substring(strFiles[i].LastIndexOf("\\") + 1, strFiles[i].Length - strFiles[i].LastIndexOf("\\") - 1);

                //开始拷贝文件,true表示覆盖同名文件
                File.Copy(strFiles[i], strToPath + "\\" + strFolderName + "\\" + strFileName, true);
            }
            DirectoryInfo dir = new DirectoryInfo(strFromPath);

            DirectoryInfo[] dics = dir.GetDirectories();

            // Subfolders are copied by recursion, and the newly created target folder is passed as
            // the destination so the tree nests: C:\scan\A001\sub ends up as E:\out\A001\sub.
            for (int j = 0; j < dics.Length; j++)
            {
                string ss = strFromPath + "\\" + dics[j].ToString();
                CopyFolder(ss, strToPath + "\\" + strFolderName);
            }
        }
        /// <summary>
        /// 保存历史记录
        /// </summary>
        /// <param name="typeName"></param>
        /// <param name="djbh"></param>
        public static void SaveBusinessHistory(string typeName,string djbh)
        {
            // Nothing is archived unless the loaded BaseSetting has SaveTemp set.
            BaseSetting setting = Services.SettingsService.Instance.GetSetting<BaseSetting>();
            if (setting.SaveTemp)
            {
                // djbh may hold several numbers separated by semicolons: "A1;A2" archives
                // ScanTemp\A1 and ScanTemp\A2 separately. An empty string yields one empty item,
                // which points at the ScanTemp folder itself.
                string[] djbhs = djbh.Split(';');
                foreach(string item in djbhs)
                {
                    string scandir = AppDomain.CurrentDomain.BaseDirectory + "ScanTemp\\" + item;
                    // The archive is grouped by today's date in yyyy_MM_dd form and then by
                    // typeName, so calls on the same day copy into the same place, and CopyFolder
                    // overwrites files with the same name.
                    string historyDir = string.Format("{0}历史记录\\{1}\\{2}\\", AppDomain.CurrentDomain.BaseDirectory, DateTime.Now.ToString("yyyy_MM_dd"), typeName);
                    // A number with no scan folder is skipped without any message.
                    if (Directory.Exists(scandir))
                    {
                        if (!Directory.Exists(historyDir)) Directory.CreateDirectory(historyDir);
                        // CopyFolder adds the item's own folder name, giving
                        // 历史记录\<date>\<typeName>\A1\... under the base directory.
                        MyIO.CopyFolder(scandir, historyDir);
                    }
                }               
            }

        }

        /// <summary>
        /// 获取后缀名
        /// </summary>
        /// <param name="filename"></param>
        /// <returns></returns>
        public static string GetPostfixStr(string filename)
        {
            // With no dot the result is empty; otherwise it keeps the dot, for example ".jpg".
            int start = filename.LastIndexOf(".");
            if (start < 0) return string.Empty;
            int length = filename.Length;
            // The search covers the whole string, so when the file name has no dot, a dot in a
            // folder name is used instead: C:\a.b\readme gives ".b\readme".
            string postfix = filename.Substring(start, length - start);
            return postfix;
        }
        /// <summary>
        /// 写文件
        /// </summary>
        /// <param name="Path">文件路径</param>
        /// <param name="Strings">文本内容</param>
        /// <returns>是否成功</returns>
        public static Object WriteFile(string Path, string Strings)
        {
            // The encoded overload's bool is returned boxed as Object, so callers must cast.
            // Encoding.UTF8 makes the StreamWriter write a byte-order mark at the start of the
            // file.
            return WriteFile(Path, Strings, Encoding.UTF8);
            
        }
        /// <summary>
        /// 将字符串 写入文件并
        /// </summary>
        /// <param name="base64Str"></param>
        /// <param name="saveFilePath"></param>
        /// <returns></returns>
        public static bool WriteFileFromBase64(string base64Str, string saveFilePath)
        {
            try
            {
                // Decoding comes first, so malformed Base64 fails before any folder or file is
                // touched; the exception is logged and false is returned.
                byte[] arr = Convert.FromBase64String(base64Str);
                // The bool from CreateDirectory is not checked; if the folder could not be made,
                // opening the stream throws and the catch below handles it.
                MyIO.CreateDirectory(Path.GetDirectoryName(saveFilePath));
                // FileMode.Create truncates an existing file, so the decoded bytes replace it
                // completely.
                using (FileStream fs = new FileStream(saveFilePath, FileMode.Create, FileAccess.Write))
                {
                    fs.Write(arr, 0, arr.Length);
                    fs.Flush();
                }
                return true;
            }
            catch (Exception ee)
            {
                MyLog.Log(ee);
                return false;
            }
        }
        /// <summary>
        /// 写文件(带编码格式)
        /// </summary>
        /// <param name="Path">文件路径</param>
        /// <param name="Strings">文本内容</param>
        /// <returns>是否成功</returns>
        public static bool WriteFile(string Path, string Strings,Encoding EncodeType)
        {
            try
            {
                // The file is first created empty if absent and then rewritten with append set to
                // false, so any earlier content is replaced rather than extended.
                if (!File.Exists(Path))
                {
                    FileStream f = File.Create(Path);
                    f.Close();
                }
                StreamWriter f2 = new StreamWriter(Path, false, EncodeType);
                f2.Write(Strings);
                f2.Close();
                f2.Dispose();
                return true;
            }
            catch (Exception ee)
            {
                // Any failure, such as a missing parent folder, returns false without logging,
                // unlike WriteFileFromBase64.
                return false;   
            }
           
        }

        /// <summary>
        /// 将数组写入文件
        /// </summary>
        /// <param name="sFilePath"></param>
        /// <param name="aBytes"></param>
        /// <returns></returns>
        public static bool WriteFile(string sFilePath, byte[] aBytes)
        {
            try
            {
                // The folder given to CreateDirectory comes from MyString.strLeft with a backslash
                // delimiter; any exception from here on returns false without logging.
                string sDirectory = MyString.strLeft(sFilePath, "\\", true);
                CreateDirectory(sDirectory);
                // FileMode.Create replaces an existing file of the same name.
                FileStream oStream = System.IO.File.Open(sFilePath, System.IO.FileMode.Create);
                oStream.Write(aBytes, 0, aBytes.Length);
                oStream.Flush();
                oStream.Close();
                return true;
            }
            catch (Exception ee)
            {
                return false;
            }
        }
        /// <summary>
        /// 将文件流保存到文件
        /// </summary>
        /// <param name="filePath">文件路径</param>
        /// <param name="fileByte">文件流</param>
        public static void SaveFile(string filePath, byte[] fileByte)
        {
            // Nothing is caught here, so any error from WriteAllBytes reaches the caller; a failed
            // CreateDirectory is only logged.
            MyIO.CreateDirectory(Path.GetDirectoryName(filePath));
            File.WriteAllBytes(filePath, fileByte);
        }

        /// <summary>
        /// 检查/创建目录
        /// </summary>
        /// <param name="sDirectory"></param>
        /// <returns></returns>
        public static bool CreateDirectory(string sDirectory)
        {
            try
            {
                // Returns true when the folder already exists or was created; an empty, null or
                // invalid path is logged and gives false instead of throwing.
                if (!Directory.Exists(sDirectory))
                {
                    Directory.CreateDirectory(sDirectory);
                }

                return true;
            }
            catch(Exception ee)
            {
                MyLog.Log(ee);
                return false;
            }
        }

        /// <summary>
        /// 删除历史文件
        /// </summary>
        /// <param name="strDir"></param>
        /// <param name="strPreName"></param>
        public static void DeleteHistoryFile(string strDir, string strPreName)
        {
            // Files are kept or deleted by string order against the prefix plus today's yyyyMMdd.
            // With prefix "log", a file named for an earlier day sorts lower and is deleted.
            // Today's "logyyyyMMdd.txt" starts the same but is longer, so it sorts higher and
            // stays.
            string filename = strPreName + DateTime.Now.ToString("yyyyMMdd");

            // A relative folder is resolved against the site or the application base. A path that
            // cannot be resolved becomes an empty string, which fails the Exists check and goes on
            // to CreateDirectory, where the error is logged.
            strDir = GetLocalFullPath(strDir);

            if (Directory.Exists(strDir))
            {
                DirectoryInfo dirInfo = new DirectoryInfo(strDir);

                foreach (FileInfo file in dirInfo.GetFiles())
                {
                    // Every file in the folder is compared, not only those with the prefix:
                    // "abc.txt" sorts before "log..." and is deleted too. CompareTo uses the
                    // current culture's ordering.
                    if (file.Name.CompareTo(filename) < 0)
                    {
                        // A file that cannot be deleted is skipped silently, and the loop goes on.
                        try
                        {
                            file.Delete();
                        }
                        catch (Exception ex)
                        {
                        }
                    }
                }
            }
            else
            {
                // A missing folder is created, so nothing is deleted on that call.
                CreateDirectory(strDir);
            }
        }

        /// <summary>
        /// 读文件
        /// </summary>
        /// <param name="Path">文件路径</param>
        /// <returns>string</returns>
        public static string ReadFile(string Path)
        {
            string s = "";
            // A missing file throws a plain Exception before any read.
            if (!File.Exists(Path))
            {
                throw new Exception("找不到相应的文件!");
            }
            else
            {
                // Only an IOException is rewrapped, as a new IOException whose message is the full
                // original text including its stack trace; other exceptions pass through
                // unchanged.
                try
                {
                    // StreamReader still honours a byte-order mark, so a file saved with another
                    // Unicode BOM is read in that encoding even though UTF-8 is requested.
                    StreamReader f2 = new StreamReader(Path, Encoding.UTF8);
                    s = f2.ReadToEnd();
                    f2.Close();
                    f2.Dispose();
                }
                catch (IOException e) { throw new IOException(e.ToString()); }

            }
            return s;
        }

        /// <summary>
        /// 读文件
        /// </summary>
        /// <param name="Path">文件路径</param>
        /// <param name="EncodeType"></param>
        /// <returns></returns>
        public static Object ReadFileEx(string Path, Encoding EncodeType)
        {
            string s = "";
            // A missing file does not throw; a fixed message is returned as the result, so callers
            // get a string either way and must compare it to tell the cases apart.
            if (!File.Exists(Path))
                s = "不存在相应的目录";
            else
            {
                StreamReader f2 = new StreamReader(Path, EncodeType);
                s = f2.ReadToEnd();
                f2.Close();
                f2.Dispose();
            }
            return s;
        }

        /// <summary>
        /// 读取文件内容到字节型数组
        /// </summary>
        /// <param name="sFilePath"></param>
        /// <returns></returns>
        public static byte[] ReadFileAByte(string sFilePath)
        {
            try
            {
                FileStream oStream = null;
                // The path is resolved the same way as other relative paths in this class; a path
                // that cannot be resolved becomes an empty string, and the open below fails.
                sFilePath = GetLocalFullPath(sFilePath);

                try
                {
                    // FileShare.ReadWrite lets the read succeed while another process has the file
                    // open for writing. Any failure to open, such as a missing file, gives null
                    // rather than an exception.
                    oStream = new FileStream(sFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                }
                catch (Exception ex)
                {
                    oStream = null;
                }

                if (oStream != null)
                {
                    Byte[] bytes = null;
                    bytes = new byte[oStream.Length];
                    // The buffer is sized from the stream length and filled with one Read call;
                    // any exception in this method ends in a null result.
                    oStream.Read(bytes, 0, (int)oStream.Length);
                    oStream.Close();
                    return bytes;
                }
                return null;
            }
            catch(Exception ee)
            {
                return null;
            }
        }

        /// <summary>
        /// 文件下载(提供较大文件的下载)
        /// </summary>
        /// <param name="DownloadFileName"></param>
        /// <param name="LocalFilePath"></param>
        /// <param name="DownloadBuffer"></param>
        public static bool ResponseDownFile(string DownloadFileName, string LocalFilePath, long DownloadBuffer)
        {
            System.IO.FileStream myFile = null;
            byte[] FileByteArrary = null;
            long fileSize = 0;
            // DownloadBuffer is in kilobytes, so 64 gives a 65,536-byte chunk. ReadFileSize starts
            // equal to BufferSize so that the loop below runs at least once.
            long BufferSize = 1024 * DownloadBuffer;
            long ReadFileSize = 0;
            ReadFileSize = BufferSize;
            FileByteArrary = new byte[ReadFileSize];

            try
            {

                myFile = System.IO.File.OpenRead(LocalFilePath);
                fileSize = myFile.Length;
                try
                {
                    // With buffering off, each BinaryWrite goes to the client as it is written,
                    // instead of the whole file being held in the response first.
                    HttpContext.Current.Response.Buffer = false;
                    HttpContext.Current.Response.AddHeader("Connection", "Keep-Alive");
                    HttpContext.Current.Response.ContentType = "application/octet-stream";
                    // UrlEncode turns spaces into '+', so they are changed to %20 to be read back
                    // as spaces: "my file.zip" becomes "my%20file.zip".
                    HttpContext.Current.Response.AddHeader("Content-Disposition", "attachment;filename=" + HttpUtility.UrlEncode(DownloadFileName).Replace("+", "%20"));
                    HttpContext.Current.Response.AddHeader("Content-Length", fileSize.ToString());
                    // The loop goes on while the last read filled the buffer. For a 150,000-byte
                    // file with 65,536-byte chunks it reads 65,536, 65,536 and 18,928 bytes, then
                    // stops. For exactly 131,072 bytes a third read returns 0, the array shrinks
                    // to 0, and an empty write ends the loop.
                    while (ReadFileSize == BufferSize)
                    {
                        ReadFileSize = myFile.Read(FileByteArrary, 0, (int)BufferSize);
                        // The array is shrunk to the number of bytes actually read, so a short
                        // last chunk sends no leftover bytes. After a short read the loop
                        // condition fails, so the smaller array is never reused.
                        Array.Resize<byte>(ref FileByteArrary, (int)ReadFileSize);
                        HttpContext.Current.Response.BinaryWrite(FileByteArrary);
                    }
                    HttpContext.Current.Response.End();

                }

                catch (System.Exception)
                {
                    return false;
                }
                finally
                {
                    // The file is closed whether streaming succeeded or not.
                    myFile.Close();
                }
            }
            catch (System.Exception)
            {
                // Reached when the file cannot be opened; no headers have been written at that
                // point.
                return false;
            }
            return true;

        }

        /// <summary>
        /// 在文件后添加内容
        /// </summary>
        /// <param name="Path"></param>
        public static void FileAdd(string Path, string strings)
        {
            // AppendText creates the file when it is missing and writes UTF-8 without a byte-order
            // mark; errors such as a missing folder propagate to the caller.
            StreamWriter sw = System.IO.File.AppendText(Path);
            sw.Write(strings);
            sw.Flush();
            sw.Close();
        }

        /// <summary>
        /// 在文件后添加内容
        /// </summary>
        /// <param name="Path"></param>
        public static void FileAdd(string Path, string strings, bool bAsNewLine)
        {
            StreamWriter sw = System.IO.File.AppendText(Path);
            if (bAsNewLine)
            {
                // WriteLine adds Environment.NewLine after the text, so successive calls put each
                // entry on its own line.
                sw.WriteLine(strings);
            }
            else
            {
                sw.Write(strings);
            }
            sw.Flush();
            sw.Close();
        }

       

        /// <summary>
        /// 文件拷贝，目标文件已存在将覆盖
        /// </summary>
        /// <param name="OrignFile">原始文件</param>
        /// <param name="NewFile">新文件路径</param>
        public static void FileCoppy(string OrignFile, string NewFile) 
        {
            // The third argument overwrites an existing NewFile; a missing source throws.
            File.Copy(OrignFile, NewFile,true);
        }

        //删除文件
        public static void FileDel(string Path)
        {
            // File.Delete treats an already absent file as no error; other failures, such as a
            // locked file, propagate.
            File.Delete(Path);
        }


        /// <summary>
        /// 文件移动
        /// </summary>
        /// <param name="OrignFile">原始路径</param>
        /// <param name="NewFile">新文件路径</param>
        public static void FileMove(string OrignFile, string NewFile) 
        {
            // File.Move does not replace an existing NewFile and throws instead.
            File.Move(OrignFile, NewFile);
        }

        /// <summary>
        /// 在当前目录下创建目录
        /// </summary>
        /// <param name="OrignFolder">当前目录</param>
        /// <param name="NewFloder">新建的目录</param>
        public static void FolderCreate(string OrignFolder, string NewFloder) 
        {
            // Changing the current directory affects the whole process and stays changed after the
            // call, so every later relative path resolves against OrignFolder; NewFloder is then
            // created relative to it.
            System.IO.Directory.SetCurrentDirectory(OrignFolder);
            System.IO.Directory.CreateDirectory(NewFloder);
        }

        /// <summary>
        /// 删除文件夹及其内容
        /// </summary>
        /// <param name="dir"></param>
        public static void DeleteFolder(string dir)
        {
            if (Directory.Exists(dir))             //如果存在这个文件夹删除之 
            {
                // Files lose their read-only flag and are deleted, subfolders are emptied by
                // recursion, and the folder itself is removed last.
                foreach (string d in Directory.GetFileSystemEntries(dir))
                {
                    if (File.Exists(d))
                    {
                        //直接删除其中的文件     
                        MyIO.SetFileReadWriteMode(2, d);
                        // Clearing the read-only flag first matters because File.Delete fails on a
                        // read-only file. SetFileReadWriteMode maps colon-free paths through the
                        // web server, so relative folders need an HTTP context.
                        File.Delete(d);
                    }
                    else
                    {
                        //递归删除子文件夹     
                        DeleteFolder(d);
                    }
                }
           
                //删除已空文件夹     
                MyIO.SetFileReadWriteMode(2, dir);
                // The non-recursive Directory.Delete succeeds because every entry has already been
                // removed above.
                Directory.Delete(dir);
            }

        }
        /// <summary>
        /// 删除文件,递归删除父文件夹
        /// </summary>
        /// <param name="strFilePath">文件物理路径</param>
        public static void DeleteFileAndDir(string strFilePath)
        {
            if (File.Exists(strFilePath))
            {
                // The parent is read before the delete so that the upward walk can start from it.
                DirectoryInfo objParentDir = Directory.GetParent(strFilePath);
                File.Delete(strFilePath);    //直接删除文件

                // Walks up one level per pass, deleting each folder that is now empty and stopping
                // at the first one that still holds files or subfolders. Deleting C:\a\b\c\f.txt,
                // where c holds only f.txt and b holds only c, removes c and b and stops at a if a
                // holds anything else.
                while (objParentDir != null)
                {
                    if (objParentDir.GetFiles().Length == 0 && objParentDir.GetDirectories().Length == 0)    //文件夹为空，则删除之
                    {
                        DirectoryInfo objCurDir = objParentDir;
                        // The full name is saved before the delete so the next parent can still be
                        // computed from the path string.
                        strFilePath = objCurDir.FullName;
                        objParentDir.Delete();
                        try
                        {
                            objParentDir = Directory.GetParent(strFilePath);
                        }
                        catch
                        {
                            objParentDir = null;
                        }
                    }
                    else
                    {
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// 拷贝文件目录及下面的文件
        /// </summary>
        /// <param name="srcPath">起始目录</param>
        /// <param name="aimPath">拷贝目录</param>
        public static void CopyDir(string srcPath, string aimPath)
        {
            // Unlike CopyFolder, the target here is the copy itself: CopyDir(C:\src, D:\dst) gives
            // D:\dst\x.txt, not D:\dst\src\x.txt. Any failure, including an empty aimPath, is
            // rethrown as a plain Exception carrying the original text, so the original type is
            // not visible to callers.
            try
            {
                //检查目标目录是否以目录分割字符结束如果不是则添加之     
                if (aimPath[aimPath.Length - 1] != Path.DirectorySeparatorChar)
                    aimPath += Path.DirectorySeparatorChar;
                if (!Directory.Exists(aimPath))
                    Directory.CreateDirectory(aimPath);
                //得到源目录的文件列表，该里面是包含文件以及目录路径的一个数组     
                string[] fileList = Directory.GetFileSystemEntries(srcPath);
                //遍历所有的文件和目录     
                foreach (string file in fileList)
                {
                    //先当作目录处理如果存在这个目录就递归Copy该目录下面的文件     
                    if (Directory.Exists(file))
                        CopyDir(file, aimPath + Path.GetFileName(file));
                    //否则直接Copy文件     
                    else
                        File.Copy(file, aimPath + Path.GetFileName(file), true);
                }
            }
            catch (Exception ee)
            {
                throw new Exception(ee.ToString());
            }
        }
       
        /// <summary>
        /// 判断指定文件是否是只读格式
        /// </summary>
        /// <param name="strSource">文件名或虚拟路径</param>
        /// <returns></returns>
        public static bool IsFileReadOnly(string strSource)
        {
            string filePath = string.Empty;
            // A colon marks an absolute local path; anything else is taken relative to the site
            // root through "~/", which needs a current HTTP context.
            if (strSource.Contains(":"))
            {
                filePath = strSource;
            }
            else
            {
                filePath = System.Web.HttpContext.Current.Server.MapPath("~/" + strSource);
            }
            FileInfo objFileInfo = new FileInfo(filePath);
            return objFileInfo.IsReadOnly;
        }

        /// <summary>
        /// 修改文件属性
        /// </summary>
        /// <param name="iMode">文件模式, 1 设置文件为只读，2设置文件为读写</param>
        /// <param name="strSource"></param>
        public static void SetFileReadWriteMode(int iMode, string strSource)
        {
            string filePath = string.Empty;
            if (strSource.Contains(":"))
            {
                filePath = strSource;
            }
            else
            {
                // Unlike IsFileReadOnly there is no "~/" prefix, so a relative path is mapped
                // against the current request's folder rather than the site root.
                filePath = System.Web.HttpContext.Current.Server.MapPath(strSource);
            }
            FileInfo objChangeFile = new FileInfo(filePath);
            // Only modes 1 and 2 change anything; any other value leaves the attribute as it is.
            switch (iMode)
            {
                case 1:
                    objChangeFile.IsReadOnly = true;
                    break;
                case 2:
                    objChangeFile.IsReadOnly = false;
                    break;
            }
        }


        /// <summary>
        /// 重命名 根据文件或者文件夹名重命名
        /// </summary>
        /// <param name="path"></param>
        /// <param name="oldname"></param>
        /// <param name="newname"></param>
        /// <param name="type"></param>
        /// <returns></returns>
        public static int ReName(string path, string oldname, string newname, int type)
        {
            int int_res = 0;
            // type 0 renames a folder, and any other value renames a file. The result is 1
            // whenever the method returns, because every failure throws.
            if (type == 0)
            {
                if (Directory.Exists(path + "\\" + oldname))
                {
                    try
                    {
                        // Dots are stripped from folder names, so a newname of "v1.2" becomes
                        // "v12"; file names keep their dots.
                        Directory.Move(path + "\\" + oldname, path + "\\" + newname.Replace(".", ""));
                    }
                    catch (System.IO.IOException ex)
                    {
                        // Only an IOException from the folder move is rewrapped as a plain
                        // Exception; other errors propagate unchanged.
                        throw new Exception(ex.ToString());
                    }
                    int_res = 1;
                }
                else throw new Exception("参数传递错误!");
            }
            else
            {
                if (System.IO.File.Exists(path + "\\" + oldname))
                {
                    try
                    {
                        File.Move(path + "\\" + oldname, path + "\\" + newname);
                    }
                    catch (Exception ex)
                    {
                        // In the file branch every exception is rewrapped as a plain Exception
                        // carrying the original text.
                        throw new Exception(ex.ToString());
                    }
                    int_res = 1;
                }
                else throw new Exception("参数传递错误!");
            }
            return int_res;
        }



        /// <summary>
        /// 删除指定的文件 或者文件夹
        /// </summary>
        /// <param name="path"></param>
        /// <param name="filename"></param>
        /// <param name="type"></param>
        /// <returns></returns>
        public static int Del(string path, string filename, int type)
        {
            int int_res = 0;
            // type 0 deletes a folder with all its contents, and any other value deletes a single
            // file. A missing target or any failure throws IOException, so a returned value is
            // always 1.
            if (type == 0)
            {
                if (Directory.Exists(path + "\\" + filename))
                {
                    try
                    {
                        Directory.Delete(path + "\\" + filename, true);
                    }
                    catch (Exception ex)
                    {
                        throw new System.IO.IOException(ex.ToString());
                    }
                    int_res = 1;
                }
                else throw new System.IO.IOException("参数错误!");
            }
            else
            {
                if (File.Exists(path + "\\" + filename))
                {
                    try
                    {
                        File.Delete(path + "\\" + filename);
                    }
                    catch (Exception ex)
                    {
                        throw new IOException(ex.ToString());
                    }
                    int_res = 1;
                }
                else throw new IOException("参数错误!");
            }
            return int_res;
        }

        /// <summary>
        /// 获取父级文件夹
        /// </summary>
        /// <param name="path"></param>
        /// <param name="temppath"></param>
        /// <returns></returns>
        public static string GetParentFolder(string path, string temppath)
        {
            if (!String.IsNullOrEmpty(path))
            {
                int int_pos = 0;
                int len = 0;
                // Returns the tail of path from the last occurrence of temppath, so
                // ("docs/a/img/x.png", "img") gives "img/x.png". temppath must occur in path,
                // since a position of -1 makes Substring throw. An empty or null path returns
                // temppath itself.
                int_pos = path.LastIndexOf(temppath);
                len = path.Length - int_pos;
                path = path.Substring(int_pos, len);
            }
            else path = temppath;
            return path;
        }

        /// <summary>
        /// 获取文件的全路径地址
        /// </summary>
        /// <param name="sPathName"></param>
        /// <returns></returns>
        public static string GetLocalFullPath(string sPathName)
        {
            try
            {
                string sDirectory = string.Empty;
                // A colon is taken to mean an absolute drive path, which is returned as given.
                if (sPathName.Contains(":"))
                {
                    sDirectory = sPathName;
                }
                else
                {
                    //加防止路径变成：~//images//这样的情况 ,如果是一个共享目录如:  \\Server02\images\test.txt  也不需要转换
                    if (sPathName.StartsWith("\\\\"))
                    {
                        return sPathName;
                    }
                    sPathName = sPathName.Replace("\\", "/");
                    // An input shorter than two characters makes Substring throw, and the catch
                    // turns that into an empty string; every other error, including a null input,
                    // also yields an empty string.
                    if (sPathName.Substring(0, 2) != "~/")
                    {
                        //如果是默认服务器根目录
                        sPathName = sPathName.TrimStart('/');
                        // Leading slashes are dropped before the prefix is added, so
                        // "images\a.jpg" and "/images/a.jpg" both become "~/images/a.jpg".
                        sPathName = "~/" + sPathName;
                    }
                    if (IsInWebenvironment() == true)
                    {
                        sDirectory = HttpContext.Current.Server.MapPath(sPathName);
                    }
                    else
                    {
                        // Outside a web request the prefix is removed and the rest is appended to
                        // the base directory with backslashes, so "~/images/a.jpg" becomes the
                        // base directory followed by \images\a.jpg.
                        sDirectory = AppDomain.CurrentDomain.BaseDirectory + "\\" + sPathName.TrimStart('~').TrimStart('/').Replace("/", "\\");
                    }
                }
                return sDirectory;
            }
            catch(Exception ee)
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// 是否在ajax访问环境下
        /// </summary>
        public static bool IsInAjaxEnvironment
        {
            get
            {
                // Returns false only when the current handler is a Page. A handler of another
                // type, a null handler or no HTTP context at all makes the cast or the Items
                // access throw, which yields true.
                try
                {
                    System.Web.UI.Page MyTemPage = (System.Web.UI.Page)HttpContext.Current.Handler;
                    int iTemp = MyTemPage.Items.Count;
                    return false;
                }
                catch (Exception ee)
                {
                    return true;
                }
            }
        }


        /// <summary>
        /// 判断是否是Web环境
        /// </summary>
        /// <returns></returns>
        public static bool IsInWebenvironment()
        {
            // HttpContext.Current is null on threads that are not serving an ASP.NET request, so
            // code running on such threads gets false.
            return HttpContext.Current != null;
        }


        /// <summary>
        /// 自定义Switch语句中文件重命名和直接重命名的功能去掉相应的函数，使代码结构更加紧凑
        /// </summary>
        /// <param name="path"></param>
        /// <param name="oldname"></param>
        /// <param name="newname"></param>
        /// <param name="type"></param>
        /// <returns></returns>
        public static int EidtName(string path, string oldname, string newname, int type)
        {
            int int_res = 0;
            // Same rules as ReName, including stripping dots from folder names, but errors from
            // Directory.Move and File.Move reach the caller unwrapped, with their original types.
            if (type == 0)
            {
                if (Directory.Exists(path + "\\" + oldname))
                {
                    Directory.Move(path + "\\" + oldname, path + "\\" + newname.Replace(".", ""));
                    int_res = 1;
                }
                else throw new Exception("参数传递错误");
            }
            else
            {
                if (File.Exists(path + "\\" + oldname))
                {
                    File.Move(path + "\\" + oldname, path + "\\" + newname);
                    int_res = 1;
                }
                else throw new Exception("参数传递错误!");
            }
            return int_res;
        }
    }
}
