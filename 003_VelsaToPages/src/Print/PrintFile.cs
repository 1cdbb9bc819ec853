/*
 * Downloads a print file by joining the calling host with an API path, sending the page's query
 * string, and saving the result into a local directory.
 */
using System.IO;
using VelsaTo.Common.Helpers;

namespace VelsaTo.Pages.Print
{
    /// <summary>
    /// 打印文件取自调用页面的主机：接口地址 + 页面传来的参数，保存到下载目录
    /// </summary>
    internal static class PrintFile
    {
        /// <returns>本地文件；下载失败返回 null，strError 为原因</returns>
        public static string Download(string strHost, string strApi, string strQuery, string strDir, string strFileName, out string strError)
        {
            strError = string.Empty;
            // Path.GetFileName keeps only the last segment of the requested name, so a/b/r.cll is
            // saved as r.cll directly in strDir.
            string strLocalFile = Path.Combine(strDir, Path.GetFileName(strFileName));
            // A leading '?' is trimmed, and a null query becomes empty before the request is made.
            if (!HttpHelper.GetFile(strHost + strApi, (strQuery ?? string.Empty).TrimStart('?'), strLocalFile))
            {
                strError = "下载文件[" + strFileName + "]失败：" + HttpHelper.LastError;
                return null;
            }
            return strLocalFile;
        }
    }
}
