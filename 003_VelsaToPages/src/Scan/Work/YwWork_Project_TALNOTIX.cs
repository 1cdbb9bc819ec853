/*
 * Carries the information-collection calls for one record. Host and Djbh are set by the page that
 * creates it, and each call posts to the server and leaves a reason in LastError on failure.
 * GetIDCardInfo reads an ID card through the local server, then uploads it via Upload_IDCard
 * before handing the parsed data back. Upload_LivingImage sends a live photo and Download_Info
 * fetches the stored form, while Clear removes the record's local temp folders.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.IO;

using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Common;

using Newtonsoft.Json.Linq;
using Newtonsoft.Json;

namespace VelsaTo.Pages.Scan.Work
{
    public class YwWork_Project_TALNOTIX
    {
        //--单据编号--
        public string Djbh { get; set; }

        //--服务地址--
        public string Host { get; set; }

        //--错误信息--
        public string LastError { get; private set; }

        //--Token--
        public string Token { get; set; }

        public SFZXX GetIDCardInfo(int xh)
        {
            string strReturn = "";
            Server.LocalServer.ReadCardAndSave2DB(null, null, null, ref strReturn);

            // The reader answers with JSON: a success value of "0" means failure, with the reason
            // in lasterror; otherwise message holds the card data as a JSON string.
            JObject rTemp = JsonConvert.DeserializeObject(strReturn) as JObject;

            if (rTemp["success"].ToString() == "0")
            {
                LastError = rTemp["lasterror"].ToString();
                return null;
            }

            var info = Newtonsoft.Json.JsonConvert.DeserializeObject<SFZXX>(rTemp["message"].ToString());


            // The raw message JSON and the card photo are uploaded before returning; if that
            // fails, LastError is already set and the card data is dropped.
            if (!Upload_IDCard(rTemp["message"].ToString(), xh, info.photopath))
                return null;

            return info;
        }

        public bool Upload_LivingImage(string imgBase64)
        {
            try
            {
                string url = Host + ApiUrl.TALNOTIX_XXCJ_Upload;
                var res = HttpHelper.PostToApi(url, new { infoType = "LivingImage", DJBH = Djbh, base64 = imgBase64, Applier = CurrentUserInfo.instance.AppUser.UserName, ApplierID = CurrentUserInfo.instance.AppUser.Id });
                if (res.State == 0)
                {
                    LastError = res.Message;
                    return false;
                }
                // Only a Result of exactly "success" counts; any other text becomes LastError.
                if (res.Result == "success")
                    return true;
                LastError = res.Result;
                return false;
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 上传身份证信息
        /// </summary>
        /// <returns></returns>
        public bool Upload_IDCard(string strJSON, int XH, string photoPATH = null)
        {
            try
            {
                string url = Host + ApiUrl.TALNOTIX_XXCJ_Upload;
                // The photo file is read and converted with a size limit of 3.8; a missing path
                // sends an empty string, and read errors land in the catch.
                var res = HttpHelper.PostToApi(url, new { infoType = "IDCard", DJBH = Djbh, XH, IDCard = strJSON, PhotoBase64 = string.IsNullOrEmpty(photoPATH) ? "" : MyImage.ByteToBase64LimitSize(File.ReadAllBytes(photoPATH), 3.8) });
                if (res.State == 0)
                {
                    LastError = res.Message;
                    return false;
                }
                if (res.Result == "success")
                    return true;
                LastError = res.Result;
                return false;
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 下载表单和基本信息
        /// </summary>
        /// <returns></returns>
        public Dictionary<string, object> Download_Info(string djbh)
        {
            try
            {
                string url = Host + ApiUrl.TALNOTIX_XXCJ_Download;
                // The request sends the Djbh property, and the result is parsed as a JSON object
                // into a dictionary.
                var res = HttpHelper.PostToApi(url, new { DJBH = Djbh });
                if (res.State == 0)
                {
                    LastError = res.Message;
                    return null;
                }
                return JsonConvert.DeserializeObject<Dictionary<string, object>>(res.Result);
            }
            catch (Exception ex)
            {
                LastError = ex.Message;
                return null;
            }
        }

        /// <summary>
        /// Same folder removal as the photo work, but without a catch, so an IO failure such as a
        /// locked file throws to the caller.
        /// </summary>
        public void Clear()
        {
            //1 删除目录
            string strTemp = AppDomain.CurrentDomain.BaseDirectory + "\\ScanTemp\\" + this.Djbh;
            if (Directory.Exists(strTemp))
            {
                Directory.Delete(strTemp, true);
            }

            strTemp = AppDomain.CurrentDomain.BaseDirectory + "\\temp\\" + this.Djbh;
            if (Directory.Exists(strTemp))
            {
                Directory.Delete(strTemp, true);
            }
        }


    }
}
