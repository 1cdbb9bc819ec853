/*
 * Holds one uploaded file as built by GetFilesInfo and derives display values from it: the name,
 * extension and icon come from File_Path, and a size label comes from Size in bytes.
 */
using VelsaTo.Common;
using System;
using System.IO;

namespace VelsaTo.Pages.Upload.Work
{
    public class UploadFileInfo
    {
        public string Id { get; set; }

        public string Clid { get; set; }


        public string Extension
        {
            get{ return  System.IO.Path.GetExtension(File_Path);}
        }
        public string Name
        {
            get
            {
                return System.IO.Path.GetFileName(File_Path);
            }
        }
        public string Icon
        {
            get
            {
                try
                {
                    // The match ignores case, and only .pdf and .jpg have their own icon. A null
                    // File_Path makes Extension null, so ToLower throws and the catch logs the
                    // error and returns a fallback path.
                    switch (Extension.ToLower())
                    {
                        case ".pdf":
                            return "/VelsaTo.Pages;component/Icons/File/pdf.png";
                        case ".jpg":
                            return "/VelsaTo.Pages;component/Icons/File/jpg.png";
                        default:
                            return "/VelsaTo.Pages;component/Icons/File/Unknown.png";
                    }
                }
                catch(Exception ex0)
                {
                    MyLog.Log(ex0);
                    return "/Icons/File/pdf.png";
                }
                
            }
        }

        public string Createtime { get; set; }

        public int Size { get; set; }

        public string FileSize
        {
            get
            {
                // Sizes above 1 MiB show as MB, smaller ones as KB, both rounded to two decimals.
                // For example, 1572864 gives 1.5MB, 2048 gives 2KB, and exactly 1048576 gives
                // 1024KB.
                if (Size > 1 * 1024 * 1024)
                {
                    return (Math.Round(Size / (1024.0 * 1024.0), 2)).ToString() + "MB";
                }
                else
                {
                    return (Math.Round(Size / (1024.0), 2)).ToString() + "KB";
                }
            }
        }
        public string XH { get; set; }
        public string File_Path { get; set; }
        /// <summary>
        /// Returns the object itself, so a data-binding path can pass on the whole item.
        /// </summary>
        public UploadFileInfo _this
        {
            get
            {
                return this;
            }
        }

    }
}
