/*
 * Wraps a System.IO.FileInfo and exposes display values for a file list: name, extension, full
 * path, creation time, a size string, and an icon resource path picked by extension. Each getter
 * reads the wrapped FileInfo on demand, so values reflect its cached state, which FileInfo loads
 * on first access and refreshes only when Refresh is called on info.
 */
using System;
using System.IO;

namespace VelsaTo.Common.Helpers
{
    public class MyFileInfo
    {
        /// <summary>
        /// info is not checked. A null makes the plain getters throw, while Icon catches the
        /// failure and returns its fallback path.
        /// </summary>
        public MyFileInfo(System.IO.FileInfo info)
        {
            this.info = info;
        }

        /// <summary>
        /// 通过文件路劲实现文件详细信息
        /// </summary>
        /// <param name="filePath"></param>
        public MyFileInfo(string filePath)
        {
            // The file need not exist. For a missing file Length throws, so FileSize throws too.
            info = new System.IO.FileInfo(filePath);
        }

        /// <summary>
        /// 文件全名
        /// </summary>
        public System.IO.FileInfo info { get; set; }

        /// <summary>
        /// 文件后缀名
        /// </summary>
        public string Extension
        {
            get
            {
                return info.Extension;
            }
        }

        /// <summary>
        /// 文件名称（带拓展名）
        /// </summary>
        public string FileName
        {
            get
            {
                return info.Name;
            }
        }
        
        /// <summary>
        /// 文件创建日期
        /// </summary>
        public DateTime CreateTime
        {
            get
            {
                return info.CreationTime;
            }
        }

        /// <summary>
        /// 文件路径
        /// </summary>
        public string FilePath
        {
            get
            {
                return info.FullName;
            }
        }

        /// <summary>
        /// 文件大小
        /// </summary>
        public string FileSize
        {
            get
            {
                // Sizes strictly above 1 MiB show in MB and everything else in KB, rounded to two
                // places and formatted with the current culture. For example, 1572864 bytes gives
                // 1.5MB, exactly 1048576 gives 1024KB, and 512 gives 0.5KB.
                if (info.Length > 1024 * 1024)
                {
                    return System.Math.Round((double)info.Length / (1024.0 * 1024.0), 2) + "MB";
                }
                else
                {
                    return System.Math.Round((double)info.Length / 1024.0, 2) + "KB";
                }
            }
        }

        /// <summary>
        /// 文件图标
        /// </summary>
        public string Icon
        {
            get
            {
                try
                {
                    // The extension is lowercased before matching, so .PDF and .pdf pick the same
                    // icon. Values are pack paths into the VelsaTo.Pages assembly, and .cll takes
                    // its icon from the Logo folder instead of File.
                    switch (info.Extension.ToLower())
                    {
                        case ".pdf":
                            return "/VelsaTo.Pages;component/Icons/File/pdf.png";
                        case ".jpg":
                            return "/VelsaTo.Pages;component/Icons/File/jpg.png";
                        case ".png":
                            return "/VelsaTo.Pages;component/Icons/File/png.png";
                        case ".bmp":
                            return "/VelsaTo.Pages;component/Icons/File/bmp.png";
                        case ".zip":
                            return "/VelsaTo.Pages;component/Icons/File/zip.png";
                        case ".cll":
                            return "/VelsaTo.Pages;component/Icons/Logo/HBCell.ico";
                        default:
                            return "/VelsaTo.Pages;component/Icons/File/Unknown.png";
                    }
                }
                catch (Exception ex)
                {
                    MyLog.Log(ex);
                    // Reached, for example, when info is null. This fallback path has no assembly
                    // component, unlike the default case above.
                    return "/Icons/File/Unknown.png";
                }
            }
        }

        //此属性是为前台数据显示而预留的
        /// <summary>
        /// 此属性是为前台数据显示而预留的
        /// </summary>
        public MyFileInfo _this
        {
            get
            {
                return this;
            }
        }

        /// <summary>
        /// 可以附带任何数据
        /// </summary>
        public object Tag { get; set; }
    }
}
