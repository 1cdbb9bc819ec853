/*
 * Runs two page-side services without their WPF pages: YwWork_UploadFile lists and deletes a
 * material's uploaded files, and MQHelper starts an inquiry on the 安成 device. Each runs against a
 * Loopback server whose reply is held in a captured variable. Each test reassigns that variable to
 * move from the success path to the failure path within one server.
 */
using System;
using System.IO;
using System.Web;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Pages.Upload.Work;
using VelsaTo.Pages.Project.ObveBex.MianQian.Serivces;
using Xunit;

namespace VelsaTo.Pages.Project.Tests
{
    /// <summary>WPF pages don't load under Mono: the workers and helpers behind them run against a loopback server.</summary>
    public class ProjectTests
    {
        [Fact]
        public void UploadedFiles_ListedForTheMaterial_AndAFailedDeleteIsReported()
        {
            // The list path gets a one-file list; every other path gets deleteReply, which starts
            // as a success.
            string deleteReply = "{\"State\":1,\"Result\":\"\"}";
            using (var server = new Loopback((c, body) =>
                c.Request.Url.AbsolutePath.EndsWith("GetSJCL_FileInfoList")
                    ? "{\"State\":1,\"Result\":\"[{\\\"ID\\\":\\\"f1\\\",\\\"XH\\\":\\\"1\\\",\\\"FileSize\\\":2048,\\\"MODIFY_TIME\\\":\\\"2024-01-02\\\",\\\"file_path\\\":\\\"/scan/D001/合同.pdf\\\"}]\"}"
                    : deleteReply))
            {
                // m_strHost sends the worker's calls to the loopback server.
                var yw = new YwWork_UploadFile(HttpUtility.ParseQueryString("cmd=upload_sjcl_file&DJBH=D001")) { DJBH = "D001", m_strHost = server.Url };
                var files = yw.GetFilesInfo("c1");
                // The material ID is posted in the body as SJCLID.
                Assert.Contains("\"SJCLID\":\"c1\"", server.LastBody);
                var file = Assert.Single(files);
                // Name is the last segment of file_path, and the icon is chosen from the .pdf
                // extension.
                Assert.Equal("合同.pdf", file.Name);
                Assert.Equal("/VelsaTo.Pages;component/Icons/File/pdf.png", file.Icon);

                Assert.True(yw.DelFile(file));
                // The delete posts the file's ID.
                Assert.Contains("f1", server.LastBody);
                deleteReply = "{\"State\":0,\"Message\":\"文件已归档\"}";
                Assert.False(yw.DelFile(file));
                // A State 0 reply makes DelFile return false, with the server message after the
                // "删除文件失败：" prefix.
                Assert.Equal("删除文件失败：文件已归档", yw.LastError);
            }
        }

        [Fact]
        public void AnchengInquiry_PostsTheFormToTheDevice_AndReportsItsErrorReply()
        {
            string reply = "{\"STATE\":\"00\",\"MSG\":\"\"}";
            using (var device = new Loopback((c, body) => reply))
            {
                // XT_MQ_IP is saved with a trailing slash.
                MySetting.Save(new CommonSetting() { XT_MQ_IP = device.Url + "/" });
                string result = string.Empty;
                Assert.True(new MQHelper().AC_StartWx("抵押人", "D001", "张三", "1", "是", ref result), result);
                // The form must carry code 0501, TYPE=0 and the case number as YWZH.
                Assert.Contains("code=0501", device.LastBody);
                Assert.Contains("TYPE=0", device.LastBody);
                Assert.Contains("YWZH=D001", device.LastBody);

                reply = "{\"STATE\":\"99\",\"MSG\":\"设备忙\"}";
                Assert.False(new MQHelper().AC_StartWx("抵押人", "D001", "张三", "1", "是", ref result));
                // A STATE other than "00" gives false, with the device's MSG after the
                // "发起问询异常(安成):" prefix.
                Assert.Equal("发起问询异常(安成):设备忙", result);
            }
        }
    }
}
