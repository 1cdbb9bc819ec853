/*
 * Builds the folder and file paths for one document's scanned images. Each material ID gets
 * BaseDirectory/DJBH/CLID/, which is created on demand. New images get increasing numbers from a
 * counter that is shared by every ID used with the same instance.
 */
using SouthCameraScan;
using System;
using System.Collections.Generic;
using System.IO;

namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// 材料扫描文件夹管理器
    /// </summary>
    public class MyScanDirManager
    {
        /// <summary>
        /// 当前单据号
        /// </summary>
        public string DJBH { get; private set; }

        /// <summary>
        /// 材料扫描文件夹
        /// </summary>
        public string BaseDirectory { get; private set; } = AppDomain.CurrentDomain.BaseDirectory + "/temp/scan/";

        /// <summary>
        /// 图片文件类型
        /// </summary>
        public string FileType { get; set; } = ".jpg";


        /// <summary>
        /// Incremented before use, so the first name handed out is number 2; it only grows and is
        /// not reset when CLID changes.
        /// </summary>
        public int CurrentXH { get; private set; } = 1;

        public Dictionary<string, List<ImageInfo>> ImagesInfo { get; set; }


        public MyScanDirManager(string djbh)
        {
            DJBH = djbh;
        }

        /// <summary>
        /// 根据ID获取保存文件夹路径
        /// </summary>
        /// <param name="CLID"></param>
        /// <returns></returns>
        public string GetDirectoryByCLID(string CLID)
        {
            string filePath = BaseDirectory + DJBH + "/" + CLID;
            // Creates the folder as a side effect, so asking for the path is enough to make it
            // exist.
            if (!Directory.Exists(filePath)) Directory.CreateDirectory(filePath);
            return BaseDirectory + DJBH + "/" + CLID + "/";
        }

        /// <summary>
        /// 获取新文件的路径
        /// </summary>
        /// <param name="CLID"></param>
        /// <returns></returns>
        public string GetNewFileName(string CLID,string fileName ="")
        {
           
            // Numbers whose files already exist are skipped: if 2.jpg and 3.jpg are present, the
            // first call returns 4.jpg. With fileName "p" the name is p2.jpg and so on. The file
            // itself is not created.
            CurrentXH++;
            string fileFullName = GetDirectoryByCLID(CLID) +fileName+ CurrentXH + FileType;
            while (File.Exists(fileFullName))
            {
                CurrentXH++;
                fileFullName = GetDirectoryByCLID(CLID) + fileName + CurrentXH + FileType;
            }
            return fileFullName;                   
        }

        /// <summary>
        /// 根据ID获取ImageInfo
        /// </summary>
        /// <param name="CLID"></param>
        /// <returns></returns>
        public ImageInfo GetImageInfo(string CLID)
        {
            return new ImageInfo();
        }
    }

}
