/*
 * Downloads the PDF for a document number into its own temp folder, has the terminal signing
 * service sign it, then uploads the file back to the server. Every outcome is written to strMsg as
 * a JSON object with one "msg" property, and the bool return tells success from failure.
 */
using System;
using VelsaTo.Common.Models;
using VelsaTo.Common.Helpers;
using VelsaTo.Common;
using System.Windows;
using static DalteTia.LogModule;
using System.IO;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json;
using TinyTerminalServiceApi;
using HttpHelper = VelsaTo.Common.Helpers.HttpHelper;

namespace VelsaTo.Server.Project.TALNOTIX
{
    public class ServerProject_TALNOTIX
    {
        public static bool Project_TALNOTIX_PDFSign(ref string strMsg, string djbh)
        {
            JObject result = new JObject();
            try
            {
                // Checked first, so an expired login causes no download or file work.
                if (CurrentUserInfo.instance.IsForbidden())
                {
                    result["msg"] = "TOKEN验证过期，请重新登录系统！";
                    strMsg = JsonConvert.SerializeObject(result); 
                    return false;
                }
                // A null djbh is sent as an empty query value.
                string url = HttpHelper.Origin + ApiUrl.TALNOTIX_DZQM_GetPDF + "?djbh=" + Uri.EscapeDataString(djbh ?? string.Empty);
                string tempRoot = string.Format("{0}temp/dzqm/", AppDomain.CurrentDomain.BaseDirectory);
                string tempPath = string.Format("{0}temp/dzqm/{1}/",AppDomain.CurrentDomain.BaseDirectory,djbh);
                string fullTempRoot = Path.GetFullPath(tempRoot);
                string fullTempPath = Path.GetFullPath(tempPath);
                // Both paths are resolved to absolute form, and the document folder must lie under
                // temp/dzqm/, so a djbh such as "..\x" that climbs out of the temp root is
                // rejected. The comparison ignores case.
                if (!fullTempPath.StartsWith(fullTempRoot, StringComparison.OrdinalIgnoreCase))
                {
                    result["msg"] = "单据编号无效！";
                    strMsg = JsonConvert.SerializeObject(result);
                    return false;
                }
                MyIO.CreateDirectory(tempPath);
                // A fresh GUID file name keeps repeated signings of one document from overwriting
                // each other's files.
                string unique = Guid.NewGuid().ToString("n");
                string pdfFile = tempPath + unique + ".pdf";
                string pdfSignFile = tempPath + unique + "_sign.pdf";
                bool success = HttpHelper.HttpGetDownloadFile(url, pdfFile);
                if (!success)
                {
                    result["msg"] = HttpHelper.LastError;
                    strMsg = JsonConvert.SerializeObject(result);
                    return false;
                }
                var rs = TALNOTIXApiService.SignaturePDF(pdfFile, null, 4, 60);
                // Any status other than Success counts as failure, and the service's message is
                // passed back.
                if (rs.Status != TinyTerminalServiceApi.ResponseStatus.Success)
                {
                    result["msg"] = rs.Message;
                    strMsg = JsonConvert.SerializeObject(result);
                    return false;
                }
                url = HttpHelper.Origin + ApiUrl.TALNOTIX_DZQM_SavePDF + "?djbh=" + Uri.EscapeDataString(djbh ?? string.Empty);
                string json = HttpHelper.HttpPostUploadFile(url, pdfFile);
                // The server's raw reply text becomes the msg value, and true is returned whatever
                // that reply says.
                result["msg"] = json;
                strMsg = JsonConvert.SerializeObject(result);
                return true;
            }
            catch (Exception ex)
            {
                // Any exception is logged and its message is returned, so callers never receive an
                // exception from this method.
                MyLog.Log(ex);
                result["msg"] = ex.Message;
                strMsg = JsonConvert.SerializeObject(result);
                return false;
            }
        }
    }
}
