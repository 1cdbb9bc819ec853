/*
 * Wraps a local companion service process and a native face-liveness camera library behind one
 * client class. The constructor starts the service executable and reads its HTTP port from an INI
 * file. Each terminal command is then built as a Request and posted as JSON to api/Run through
 * ApiRun, which retries and turns the JSON reply into a Response. Public wrappers either pass that
 * Response through CheckData or map a Result of 0 into a typed ResponseResult. BinocularCamera
 * drives the native library: it opens the camera, streams frames to the service from a background
 * task, and blocks on a static TaskCompletionSource that the native callback completes, optionally
 * comparing the captured face with an ID photo through GetFeature and CompFeature. The callback,
 * cancellation token, promise and deadline are static, so every instance shares them.
 */
using System.Windows.Forms;
using System.Diagnostics;
using System.Drawing;

using IniParser;
using IniParser.Model;
using System.Collections.Generic;

using Spire.Pdf;

using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

using TinyTerminalServiceApi.AutoBiopsyFace;
using TinyTerminalServiceApi.DataInfo;
using TinyTerminalServiceApi.DataMode;
using System.Threading.Tasks;
using System.Threading;
using System.Linq;
using System.Xml;
using System;
using System.Runtime.InteropServices;

namespace TinyTerminalServiceApi
{
    /// <summary>
    /// HTTP calls use per-instance state (the port), while all camera-session state is static, so
    /// only one BinocularCamera session can be active per process no matter how many instances
    /// exist.
    /// </summary>
    public class TinyTerminalServiceApi
    {
        /// <summary>
        /// HTTP API Port
        /// </summary>
        private readonly String _port;
        /// <summary>
        /// Held in a static field so the delegate passed to the native SetCallback stays referenced
        /// after BinocularCamera returns; it is assigned once and reused by later calls.
        /// </summary>
        private static AutoBiopsyFace.AutoBiopsyFace.AutoBiopsyFace_CallBack _callback;
        /// <summary>
        /// HTTP API URL
        /// </summary>
        private String ApiUrl => "http://127.0.0.1:" + _port + "/";
        /// <summary>
        /// 配置文件读取
        /// </summary>
        private readonly FileIniDataParser _parser = new FileIniDataParser();

        /// <summary>
        /// Each construction calls runService, so every new instance starts another service process
        /// before the port is read.
        /// </summary>
        public TinyTerminalServiceApi()
        {
            runService();
            // The INI file sits in a TinyTerminalService folder under the application base
            // directory, next to the executable that runService launches.
            IniData lcmp_config = _parser.ReadFile(AppDomain.CurrentDomain.BaseDirectory + "/TinyTerminalService/config.ini");
            _port = lcmp_config["HttpApi"]["PORT"];
        }

        /// <summary>
        /// Fires the service executable without waiting for it and without redirecting any stream;
        /// disposing the Process object releases only the local handle, and the child process keeps
        /// running.
        /// </summary>
        public static void runService()
        {
            var tts = Application.StartupPath + "/TinyTerminalService/TinyTerminalService.exe";
            var process = new Process
            {
                StartInfo =
                {
                    UseShellExecute = false,
                    RedirectStandardOutput = false,
                    RedirectStandardError = false,
                    RedirectStandardInput = false,
                    FileName = tts
                }
            };
            process.Start();
            process.Dispose();
        }
        /// <summary>
        /// 跟服务进行交互
        /// </summary>
        /// <param name="request"></param>
        /// <returns></returns>
        private Response ApiRun(Request request = null)
        {
            // A missing request becomes an empty command (Type and Mode "", Body null), which is
            // still posted.
            if (request == null) request = new Request();
            var http = new HttpHelper();
            HttpResult httpResult = null;
            // Up to three attempts, 100 ms apart; the loop stops at the first 200 OK, and a third
            // failure still sleeps once before falling through.
            for (int i = 0; i < 3; i++)
            {
                // The whole Request is serialized as the POST body, so Body can be a string, a
                // number or a JObject and keeps that JSON shape.
                httpResult = http.GetHtml(new HttpItem
                {
                    Accept = "application/json",
                    ContentType = "application/json",
                    URL = ApiUrl + "api/Run",
                    Postdata = Tools.ToJsonString(request),
                    Method = "POST"
                });
                if (httpResult.StatusCode == System.Net.HttpStatusCode.OK) break;
                System.Threading.Thread.Sleep(100);
            }

            // Transport failures never throw here; they become Result -1 with State set to the
            // HTTP status, for example a 500 reply gives Result -1 and State 500.
            if (httpResult == null || httpResult.StatusCode != System.Net.HttpStatusCode.OK)
            {
                return new Response()
                {
                    Result = -1,
                    State = httpResult == null ? -1 : (int)httpResult.StatusCode,
                    Body = "httpResult.StatusCode not OK"
                };
            }
            // On HTTP success the reply text is deserialized as a Response; callers treat its
            // Result of 0 as success and anything else as a service-side error.
            return Tools.ToObject<Response>(httpResult.Html);
        }
        /// <summary>
        /// 获取支持的串口列表
        /// </summary>
        public String[] Devices
        {
            get
            {
                var r = ApiRun(new Request
                {
                    Type = "getDevices"
                });
                // Any failure yields an empty array rather than an exception, so callers cannot
                // tell "no ports" from "service unreachable".
                if (r.Result != 0) return new String[] { };
                return Tools.ToObject<String[]>(r.Body);
            }
        }
        /// <summary>
        /// 判断数据是否为正常引用
        /// </summary>
        /// <param name="json"></param>
        /// <returns></returns>
        private static ResponseResult CheckData(Response json)
        {
            // Result 0 maps to success and any other value to an error. The fallback message
            // applies only when Body is null; an empty Body (the Response default) passes through
            // as empty text.
            if (json.Result == 0)
            {
                return ToResponseResult.ToSuccess(json.Body??"操作成功");
            }
            else
            {
                return ToResponseResult.ToError(json.Body ?? "操作失败");
            }
        }
        /// <summary>
        /// 设置路由
        /// </summary>
        /// <param name="routeType"></param>
        /// <returns></returns>
        public ResponseResult Route(RouteType routeType)
        {
            // The enum is turned into the Mode text by RouteTypeToString; the service answers only
            // with success or failure.
            return CheckData(ApiRun(new Request
            {
                Type = "Route",
                Mode = RouteTypeToString.toString(routeType)
            }));
        }
        /// <summary>
        /// 获取路由
        /// </summary>
        /// <returns></returns>
        public ResponseResult<RouteType> GetRoute()
        {
            var r = ApiRun(new Request
            {
                Type = "GetRoute"
            });
            if (r.Result != 0) return ToResponseResult.ToError<RouteType>(r.Body ?? "操作失败");
            // The reply Body carries the route name, converted back to the enum by
            // RouteTypeToString.ToRouteType.
            return ToResponseResult.ToSuccess(RouteTypeToString.ToRouteType(r.Body));
        }
        /// <summary>
        /// 是否为对应的界面
        /// </summary>
        /// <returns></returns>
        public Boolean IsReady()
        {
            // Only the status of GetRoute is checked; which route is active is not compared, and
            // any transport or service error counts as not ready.
            return GetRoute().Status == ResponseStatus.HasResult;
        }
        /// <summary>
        /// 开始录屏
        /// </summary>
        /// <returns></returns>
        public ResponseResult StartRecording()
        {
            return CheckData(ApiRun(new Request
            {
                Type = "Recording",
                Mode = "start",
            }));
        }
        /// <summary>
        /// 结束录屏
        /// </summary>
        /// <param name="path">录屏的path</param>
        /// <returns></returns>
        public ResponseResult StopRecording(String path)
        {
            var r = ApiRun(new Request
            {
                Type = "Recording",
                Mode = "stop"
            });
            // On failure nothing is written to path; on success Body holds the recording as
            // Base64, which is decoded to the file before the result is built.
            if (r.Result != 0) return ToResponseResult.ToError(r.Body ?? "执行失败");
            Tools.Base64ToOriFile(r.Body, path);
            return CheckData(r);
        }
        /// <summary>
        /// 启动视厅自助
        /// </summary>
        /// <returns></returns>
        public ResponseResult StartApp(StartAppName appName)
        {
            // The enum is converted to the Mode text by StartAppNameToString before posting.
            return CheckData(ApiRun(new Request()
            {
                Type = "StartApp",
                Mode = StartAppNameToString.toString(appName)
            }));
        }
        /// <summary>
        /// 启动开发者按钮
        /// </summary>
        /// <returns></returns>
        public ResponseResult EnableVConsole()
        {
            return CheckData(ApiRun(new Request()
            {
                Type = "EnableVConsole"
            }));
        }
        /// <summary>
        /// 刷新页面
        /// </summary>
        /// <returns></returns>
        public ResponseResult ReloadWebPage()
        {
            return CheckData(ApiRun(new Request()
            {
                Type = "ReloadWebPage"
            }));
        }
        /// <summary>
        /// 全屏截图
        /// </summary>
        /// <returns></returns>
        public ResponseResult<Bitmap> TakeScreenShot()
        {
            var r=ApiRun(new Request()
            {
                Type = "ReloadWebPage"
            });
            if (r.Result != 0) return ToResponseResult.ToError<Bitmap>(r.Body ?? "操作失败");
            // The Body text is decoded from Base64 into a new Bitmap.
            return ToResponseResult.ToSuccess(Tools.Base64ToBitmap(r.Body));
        }

        /// <summary>
        /// TTS
        /// </summary>
        /// <returns></returns>
        public ResponseResult TTS(string message)
        {
            // The message text travels as the request Body.
            return CheckData(ApiRun(new Request()
            {
                Type = "TTS",
                Body = message
            }));
        }
        /// <summary>
        /// 设置音量
        /// </summary>
        /// <param name="changeVolume"></param>
        /// <returns></returns>
        public ResponseResult<int> SetVolume(int changeVolume)
        {
            // changeVolume is sent as a JSON number, not text.
            Response r = ApiRun(new Request()
            {
                Type = "SetVolume",
                Body = changeVolume
            });
            if (r.Result != 0) return ToResponseResult.ToError<int>(r.Body ?? "操作失败");
            // The reply Body is parsed with Convert.ToInt32, which throws on non-numeric text such
            // as "" and returns 0 for null.
            return ToResponseResult.ToSuccess(Convert.ToInt32(r.Body));
        }
        /// <summary>
        /// 执行设备任务
        /// </summary>
        /// <param name="mode"></param>
        /// <param name="param"></param>
        /// <returns></returns>
        public ResponseResult<Object> RunDevice(DeviceType mode, String param = "")
        {
            // param is always sent as text; ScanQrCode, for example, passes a timeout of 30 as
            // "30".
            var r = ApiRun(new Request()
            {
                Type = "DevicePower",
                Mode = DeviceTypeToString.toString(mode),
                Body = param
            });
            // Unlike CheckData, both a null and an empty Body fall back to the default error
            // message here.
            if (r.Result != 0) return ToResponseResult.ToError<object>(String.IsNullOrEmpty(r.Body) ? "操作失败" : r.Body);

            var str = r.Body;
            // The shape of Result depends on the device: IdCard gives IdInfo, Fingerprint and
            // HanWang give a Bitmap decoded from Base64, FaceCheck gives FaceInfo, ScanQr gives
            // the raw text; callers must cast Result accordingly.
            switch (mode)
            {
                case DeviceType.IdCard: return new ResponseResult<Object>()
                {
                    Status = ResponseStatus.HasResult,
                    Result = Tools.ToObject<IdInfo>(str)
                };
                case DeviceType.Fingerprint: return new ResponseResult<Object>()
                {
                    Status = ResponseStatus.HasResult,
                    Result = Tools.Base64ToBitmap(str)
                };
                case DeviceType.HanWang: return new ResponseResult<Object>()
                {
                    Status = ResponseStatus.HasResult,
                    Result = Tools.Base64ToBitmap(str)
                };
                case DeviceType.FaceCheck: return new ResponseResult<Object>()
                {
                    Status = ResponseStatus.HasResult,
                    Result = Tools.ToObject<FaceInfo>(str)
                };
                case DeviceType.ScanQr: return new ResponseResult<Object>()
                {
                    Status = ResponseStatus.HasResult,
                    Result = str
                };
            }
            // Any other DeviceType ends up as an error carrying the Body, even though the service
            // reported success.
            return ToResponseResult.ToError<object>(r.Body ?? "操作失败");
        }
        /// <summary>
        /// 更新坐席人员信息
        /// </summary>
        /// <param name="staffInfo"></param>
        /// <returns></returns>
        public ResponseResult UpdateStaffInfo(StaffInfo staffInfo)
        {
            // The staff record is serialized to a JSON string first, so it travels as an escaped
            // string inside the request rather than as a nested object.
            return CheckData(ApiRun(new Request()
            {
                Type = "StaffInfo",
                Body = Tools.ToJsonString(staffInfo)
            }));
        }
        /// <summary>
        /// 评价器
        /// </summary>
        /// <param name="serviceEvaluationInfo"></param>
        /// <returns></returns>
        public ResponseResult ServiceEvaluation(ServiceEvaluationInfo serviceEvaluationInfo = null)
        {
            // A null argument is replaced with a built-in form: a title, three info tips, a
            // five-star rating whose six messages start with the prompt shown before a click, four
            // unchecked praise labels, and a free-text box limited to 200 characters.
            if (serviceEvaluationInfo == null)
            {
                serviceEvaluationInfo = new ServiceEvaluationInfo()
                {
                    Title = "请评价此次服务",
                    Tips = new List<ServiceEvaluationTips>() {
                    new ServiceEvaluationTips()
                    {
                        Title="您办理的业务",
                            Value="互联网药品信息服务资格证书换发"
                    },
                    new ServiceEvaluationTips()
                    {
                        Title="办理部门",
                            Value="zalnovia"
                    },
                    new ServiceEvaluationTips()
                    {
                        Title="办理大厅",
                            Value="belrelor"
                    }
                },
                    Star = new ServiceEvaluationStar()
                    {
                        Title = "您对整体服务满意吗？<span style='color:red;'>*</span>",
                        Length = 5,
                        Offset = 0,
                        Messages = new List<String>()
                        {
                            "请点击评价",
                            "非常不满意",
                            "不满意",
                            "一般",
                            "满意",
                            "非常满意"
                        }
                    },
                    Label = new ServiceEvaluationLabel()
                    {
                        Title = "哪些服务值得表扬？",
                        Data = new List<ServiceEvaluationLabelData>() {
                        new ServiceEvaluationLabelData()
                        {
                            Label = "服务热情周到",
                            Checked = false
                        },
                        new ServiceEvaluationLabelData()
                        {
                            Label = "业务熟悉 ， 办事效率高",
                            Checked = false
                        },
                        new ServiceEvaluationLabelData()
                        {
                            Label = "大厅功能区设置非常合理",
                            Checked = false
                        },
                        new ServiceEvaluationLabelData()
                        {
                            Label = "窗口指引非常明确",
                            Checked = false
                        }
                    }
                    },
                    Suggest = new ServiceEvaluationSuggestInfo()
                    {
                        Title = "请输入您想说的其他评价",
                        Enable = true,
                        Data = "",
                        Maxlength = 200
                    }
                };
            }
            // As with UpdateStaffInfo, the form is sent as a JSON string inside Body.
            return CheckData(ApiRun(new Request()
            {
                Type = "ServiceEvaluation",
                Body = Tools.ToJsonString(serviceEvaluationInfo)
            }));
        }
        /// <summary>
        /// Reads back the evaluation the user submitted on the terminal; an empty Body is sent with
        /// the request.
        /// </summary>
        public ResponseResult<ServiceEvaluationInfoResult> GetServiceEvaluation()
        {
            var r = ApiRun(new Request()
            {
                Type = "GetServiceEvaluation",
                Body = ""
            });
            if (r.Result != 0) return ToResponseResult.ToError<ServiceEvaluationInfoResult>(r.Body ?? "操作失败");
            // The reply Body is deserialized into ServiceEvaluationInfoResult; a malformed reply
            // surfaces as whatever Tools.ToObject does on bad JSON.
            return ToResponseResult.ToSuccess(Tools.ToObject<ServiceEvaluationInfoResult>(r.Body));
        }
        /// <summary>
        /// 自定义页面显示
        /// </summary>
        /// <param name="company">公司名称</param>
        /// <param name="staff">人员名称</param>
        /// <returns></returns>
        public ResponseResult ContentValue(String company, String staff)
        {
            // Body is a JObject, so Company and Staff go out as a nested JSON object, unlike the
            // string-encoded bodies of UpdateStaffInfo.
            return CheckData(ApiRun(new Request()
            {
                Type = "ContentValue",
                Body = new JObject()
                {
                    ["Company"] = company,
                    ["Staff"] = staff
                }
            }));
        }

        /// <summary>
        /// 首页提示
        /// </summary>
        /// <param name="homeTips"></param>
        /// <param name="type"></param>
        /// <returns></returns>
        public ResponseResult HomeTips(String homeTips, String type = "markdown")
        {
            // The text goes under "data" and its format under "type", which defaults to
            // "markdown".
            return CheckData(ApiRun(new Request()
            {
                Type = "HomeTips",
                Body = new JObject()
                {
                    ["data"] = homeTips,
                    ["type"] = type
                }
            }));
        }
        /// <summary>
        /// 签字页面提示
        /// </summary>
        /// <param name="autographTips"></param>
        /// <param name="type"></param>
        /// <returns></returns>
        public ResponseResult AutographTips(String autographTips, String type = "markdown")
        {
            // Same data/type layout as HomeTips, aimed at the signing page.
            return CheckData(ApiRun(new Request()
            {
                Type = "AutographTips",
                Body = new JObject()
                {
                    ["data"] = autographTips,
                    ["type"] = type
                }
            }));
        }
        /// <summary>
        /// 小面板html
        /// </summary>
        /// <param name="html"></param>
        /// <returns></returns>
        public ResponseResult MiniDivHtml(String html)
        {
            // The HTML is passed through as raw text.
            return CheckData(ApiRun(new Request()
            {
                Type = "MiniDivHtml",
                Body = html
            }));
        }
        /// <summary>
        /// 大面板html
        /// </summary>
        /// <param name="html"></param>
        /// <returns></returns>
        public ResponseResult FullDivHtml(String html)
        {
            // Same as MiniDivHtml, for the full-size panel.
            return CheckData(ApiRun(new Request()
            {
                Type = "FullDivHtml",
                Body = html
            }));
        }

        /// <summary>
        /// 设置等待窗口的提示
        /// </summary>
        /// <param name="loadingTips"></param>
        /// <returns></returns>
        public ResponseResult LoadingTips(String loadingTips)
        {
            // The tip text is sent as the request Body.
            return CheckData(ApiRun(new Request()
            {
                Type = "LoadingTips",
                Body = loadingTips
            }));
        }
        /// <summary>
        /// 设置加载图片列表
        /// </summary>
        /// <param name="loadingImages"></param>
        /// <returns></returns>
        public ResponseResult LoadingImages(List<Bitmap> loadingImages)
        {
            // Each bitmap is converted to Base64 and the list is serialized into a JSON array
            // string; a null list makes Select throw before any request is made.
            List<String> images = loadingImages.Select(bmp => Tools.ToBase64(bmp)).ToList();
            return CheckData(ApiRun(new Request()
            {
                Type = "LoadingTips",
                Body = Tools.ToJsonString(images)
            }));
        }
        /// <summary>
        /// 设置当前PDF预览的图片
        /// </summary>
        /// <param name="bmp"></param>
        /// <returns></returns>
        public ResponseResult UpdatePDF(Image bmp)
        {
            // A single page image goes out as Base64 under the ShowPDF command.
            return CheckData(ApiRun(new Request()
            {
                Type = "ShowPDF",
                Body = Tools.ToBase64(bmp),
            }));
        }
        /// <summary>
        /// 签字PDF
        /// </summary>
        /// <returns></returns>
        public ResponseResult<List<SignaturePdfData>> SignaturePDF(String pdfPath, String pdfType, int opType, int outTime, String paramsJson)
        {
            // The PDF goes to the service as Base64; the reply names the signed file in PdfNewPath,
            // which then replaces pdfPath, so the caller finds the signed PDF where the original was.
            var r = ApiRun(new Request()
            {
                Type = "SignaturePDF",
                Body = new JObject()
                {
                    ["pdf"] = Convert.ToBase64String(System.IO.File.ReadAllBytes(pdfPath)),
                    ["pdfType"] = pdfType,
                    ["opType"] = opType,
                    ["outTime"] = outTime,
                    ["paramsJson"] = paramsJson
                }
            });
            // A service-side failure returns before any file is touched, leaving pdfPath
            // unchanged.
            if (r.Result != 0) return ToResponseResult.ToError<List<SignaturePdfData>>(r.Body ?? "签字失败");
            var list = Tools.ToObject<List<SignaturePdfData>>(r.Body);
            // Picks the first entry with a non-empty PdfNewPath; a null list, or one with no such
            // entry, leaves newPath null.
            String newPath = list?.FirstOrDefault(d => !String.IsNullOrEmpty(d.PdfNewPath))?.PdfNewPath;
            // Without a path that exists on disk the call fails and the original PDF is left in
            // place.
            if (newPath == null || !System.IO.File.Exists(newPath)) return ToResponseResult.ToError<List<SignaturePdfData>>("终端没有返回签字后的PDF");
            // Full paths are compared so a reply naming pdfPath itself is not copied onto itself;
            // otherwise the signed file overwrites pdfPath, e.g. C:\out\a2.pdf is copied over
            // C:\in\a.pdf.
            if (System.IO.Path.GetFullPath(newPath) != System.IO.Path.GetFullPath(pdfPath)) System.IO.File.Copy(newPath, pdfPath, true);
            return ToResponseResult.ToSuccess(list);
        }
        /// <summary>
        /// 扫描支付宝的一个二维码
        /// </summary>
        /// <param name="timeout"></param>
        /// <returns></returns>
        public ResponseResult<Object> ScanQrCode(int timeout)
        {
            // Delegates to RunDevice with the timeout as decimal text; a successful Result is the
            // scanned string.
            return RunDevice(DeviceType.ScanQr, timeout + "");
        }
        /// <summary>
        /// 视频预览(显示图片和身份信息)
        /// </summary>
        /// <param name="bmp">不再调用此项，转而使用BinocularCamera的图片进行显示</param>
        /// <returns></returns>
        public ResponseResult VideoShow(Image bmp = null)
        {
            // A null image sends a null Body, which BinocularCamera uses to clear the preview
            // photo.
            return CheckData(ApiRun(new Request()
            {
                Type = "VideoShow",
                Body = bmp != null ? Tools.ToBase64(bmp) : null
            }));
        }
        /// <summary>
        /// 视频预览(显示图片和身份信息)
        /// </summary>
        /// <param name="info">不再调用此项，转而使用BinocularCamera的IdInfo指定的图片和信息进行替换显示</param>
        /// <returns></returns>
        public ResponseResult VideoIdInfo(IdInfo info = null)
        {
            // A null info sends an empty string, which BinocularCamera uses to clear the displayed
            // ID details.
            return CheckData(ApiRun(new Request()
            {
                Type = "VideoIdInfo",
                Body = info == null ? "" : Tools.ToJsonString(info)
            }));
        }
        /// <summary>
        /// 视频预览(显示分数和检测到的人脸图片)
        /// </summary>
        /// <param name="score"></param>
        /// <param name="message"></param>
        /// <param name="bmp"></param>
        /// <returns></returns>
        public ResponseResult BinocularCameraScore(int score, String message, Image bmp)
        {
            // Posts the score, message and Base64 photo together as one JObject under the
            // BinocularCameraScore command.
            return CheckData(ApiRun(new Request()
            {
                Type = "BinocularCameraScore",
                Body = new JObject() {
                    ["score"] = score,
                    ["message"] = message,
                    ["photo"] = Tools.ToBase64(bmp)
                }
            }));
        }
        /// <summary>
        /// 视频预览(显示分数和检测到的人脸图片)
        /// </summary>
        /// <param name="message"></param>
        /// <param name="bmp"></param>
        /// <returns></returns>
        public ResponseResult BinocularCameraScore(String message = "", Image bmp = null)
        {
            // This overload always sends score 0 under the BinocularCamera command, with a null
            // photo when bmp is null; BinocularCamera calls it with empty values to clear the
            // score panel.
            return CheckData(ApiRun(new Request()
            {
                Type = "BinocularCamera",
                Body = new JObject() {
                    ["score"] = 0,
                    ["message"] = message,
                    ["photo"] = bmp==null? null : Tools.ToBase64(bmp)
                }
            }));
        }

        /// <summary>
        /// The user ID travels as the Body text; on success the reply is deserialized into the
        /// logged-in StaffInfo.
        /// </summary>
        public ResponseResult<StaffInfo> UserLogin(String UserID)
        {
            var r = ApiRun(new Request()
            {
                Type = "UserLoginByID",
                Body = UserID
            });
            if (r.Result != 0) return ToResponseResult.ToError<StaffInfo>(r.Body ?? "操作失败");
            return ToResponseResult.ToSuccess(Tools.ToObject<StaffInfo>(r.Body));
        }

        public ResponseResult UserLogout()
        {
            return CheckData(ApiRun(new Request()
            {
                Type = "UserLogout"
            }));
        }

        private static AutoResetEvent _FaceEvent = new AutoResetEvent(false);

        /// <summary>
        /// Signals the frame-snapping task to stop; BinocularCamera replaces it at the start of
        /// each session and cancels it in its finally block.
        /// </summary>
        private static CancellationTokenSource _cancelToken = null;

        /// <summary>
        /// Blocks the calling thread until a live face is captured (and, with idInfo, matches the
        /// ID photo with at least score points) or the deadline passes. timeOut is in seconds with
        /// a floor of 5. The returned Bitmap comes from the native callback; rejected captures are
        /// disposed before the next attempt.
        /// </summary>
        public ResponseResult<Bitmap> BinocularCamera(IntPtr hWnd, IdInfo idInfo = null, int timeOut = 30, int score = 75, bool updw = false)
        {

            // Clears photo, ID details and score first so data from an earlier session is not
            // shown.
            VideoShow(null); // 清除照片
            VideoIdInfo(null); // 清除身份证信息
            BinocularCameraScore("", null); // 清除分数

            int _ret_code = 0;
            byte[] idFeature0 = null;

            // The ID photo's feature is extracted once up front and reused for every attempt;
            // GetFeature returns the feature's byte length, so zero or below means failure.
            if (idInfo != null)
            {
                if (idInfo.Bitmap == null)
                    return ToResponseResult.ToError<Bitmap>("参数错误");
                _ret_code = GetFeature(idInfo.Bitmap, out idFeature0);
                
                if (_ret_code <= 0)
                    return ToResponseResult.ToError<Bitmap>("身份证特征提取失败，请检查参数是否正确");
                VideoIdInfo(idInfo);
            }


            // Cancels a leftover token from an earlier session before creating a new one.
            if (_cancelToken != null && !_cancelToken.IsCancellationRequested)
            {
                _cancelToken.Cancel();
                _cancelToken = null;
            }
            _cancelToken = new CancellationTokenSource();

            // timeOut is clamped to at least 5 seconds, so 2 becomes 5, and the deadline is set to
            // now plus timeOut * 1000 in GetTimeStamp units.
            try
            {
                // 超时限制
                if (timeOut < 5) timeOut = 5;

                //设置日志
                AutoBiopsyFace.AutoBiopsyFace.SetLog(3);

                //设置回调
                if (_callback == null)
                {
                    // Because _callback is static, later instances reuse the delegate bound to the
                    // first instance that set it.
                    _callback = BinocularCameraCallback;
                }
                GC.KeepAlive(_callback);
                GC.KeepAlive(hWnd);
                // The callback is registered before Open and DetectAsyn so every detection event
                // reaches BinocularCameraCallback.
                AutoBiopsyFace.AutoBiopsyFace.SetCallback(_callback);

                // 设置显示窗口
                _ret_code = AutoBiopsyFace.AutoBiopsyFace.SetDisplayWindow(0, hWnd);
                // The camera configuration is built as an XML document, extended below, and handed
                // to Open as a string.
                var xml = new XmlDocument();
                xml.LoadXml(
@"<?xml version = ""1.0"" encoding=""utf-8"" ?>
<param>
    <Infrared>1</Infrared>
    <imgWidth>640</imgWidth>
    <imgHeight>480</imgHeight>
    <roiW>640</roiW>
    <roiH>480</roiH>
    <roiX>0</roiX>
    <roiY>0</roiY>
    <imgCompress>85</imgCompress>
    <pupilDistMin>0</pupilDistMin>
    <pupilDistMax>300</pupilDistMax>
    <isActived>1</isActived>
    <nirCount>1</nirCount>
    <liveThreshold>0.7</liveThreshold>
    <isAudio>1</isAudio>
    <isText>1</isText>
    <timeOut>5</timeOut>
    <version>1.1.7.2</version>
    <deviceIdxCol>0</deviceIdxCol>
    <deviceIdxNir>1</deviceIdxNir>
    <definitionAsk>10</definitionAsk>
    <compareFacePos>1</compareFacePos>
    <headLeft>30</headLeft>
    <headRight>-30</headRight>
    <headLow>-30</headLow>
    <headHigh>30</headHigh>
    <eyeDegree>10</eyeDegree>
    <mouthDegree>30</mouthDegree>
    <edage1>0.01</edage1>
    <edage2>0.99</edage2>
    <track>0</track>
    <AlphaLayerType>5</AlphaLayerType>
    <moveList>012</moveList>
    <flip>0</flip>
    <fill>1</fill>
</param>
");

                var updw_ele = xml.CreateElement("updw");
                updw_ele.InnerXml = updw ? "1" : "0";
                // ChildNodes[1] is the param element, because ChildNodes[0] is the XML
                // declaration; updw is appended as 1 or 0.
                xml.ChildNodes[1].AppendChild(updw_ele);// updw 900 × 1200

                _ret_code = AutoBiopsyFace.AutoBiopsyFace.Open(xml.InnerXml);
                // Both 0 and -13 are accepted as opened; any other code aborts with that code in
                // the message, and the finally block still stops and frees the library.
                if (_ret_code != 0 && _ret_code != -13)
                {
                    return ToResponseResult.ToError<Bitmap>(String.Format("双目启动失败：{0}", _ret_code));
                }

                // Polls SnapFrame about every 20 ms and posts each frame to the service through
                // VideoShow (one HTTP call per frame). It rereads the shared static _cancelToken
                // on every pass and exits once it is null or cancelled.
                var _snap_frame_task = new Task(() => {
                    while (true)
                    {
                        if (_cancelToken == null || _cancelToken.IsCancellationRequested) return;
                        try
                        {
                            var buff = new Byte[102400];
                            var length = buff.Length;
                            // The buffer holds 102400 bytes; SnapFrame reports the real frame size
                            // through length, and only those bytes are decoded.
                            int ret_code = AutoBiopsyFace.AutoBiopsyFace.SnapFrame(buff, ref length);
                            if (ret_code == 0)
                            {
                                var bmp = Tools.ByteToBitmap(buff.Take(length).ToArray());
                                buff = null;
                                VideoShow(bmp);
                                bmp.Dispose();
                            }
                        }
                        finally
                        {
                            // The sleep runs even when a step throws; with no catch, an exception
                            // still ends the task after that sleep.
                            Thread.Sleep(20);//支持摄像机30FPS，抓帧率为当前设置为50FPS
                        }
                    }
                });
                _snap_frame_task.Start();
                // The deadline is written with Interlocked because CancelBinocularCamera, on
                // another thread, sets it to 0 to end the loop.
                Interlocked.Exchange(ref BinocularCameraPromiseTimeEnd, (Tools.GetTimeStamp() + timeOut * 1000));

                // Each pass creates a fresh promise, starts one asynchronous detection, then
                // blocks until the callback fills that promise.
                do
                {

#region 清除上次promise，并构造新的promise
                    // An unfinished previous promise is completed with a cancel error before being
                    // replaced, so anything waiting on it is released; finished ones are just
                    // disposed.
                    lock (BinocularCameraPromiseLock)
                    {
                        if (_binocularCameraPromise != null)
                        {
                            switch (_binocularCameraPromise.Task.Status)
                            {
                                case TaskStatus.RanToCompletion:
                                case TaskStatus.Canceled:
                                case TaskStatus.Faulted:
                                    break;
                                default:
                                    _binocularCameraPromise?.TrySetResult(ToResponseResult.ToError<Bitmap>("活检取消"));
                                    break;
                            }
                            _binocularCameraPromise.Task.Dispose();
                            _binocularCameraPromise = null;
                        }
                        _binocularCameraPromise = new TaskCompletionSource<ResponseResult<Bitmap>>();
                    }
#endregion
                    
                    // A negative DetectAsyn result stops detection, waits 100 ms and retries;
                    // continue in a do-while jumps to the deadline check.
                    _ret_code = AutoBiopsyFace.AutoBiopsyFace.DetectAsyn();
                    if (_ret_code < 0)
                    {
                        AutoBiopsyFace.AutoBiopsyFace.Stop();
                        Thread.Sleep(100);
                        continue;
                    }

                    // Task.Result blocks until BinocularCameraCallback completes the promise; this
                    // wait has no timeout of its own, so the deadline is only checked between
                    // attempts.
                    if (_binocularCameraPromise.Task.Result is ResponseResult<Bitmap> r)
                    {
                        // Error results (timeouts, unreadable images, cancels) skip this block and
                        // the loop tries again while time remains.
                        if (r.Status == ResponseStatus.HasResult)
                        {// 如果成功抓取到用户照片
                            // Without ID information the first captured face is returned as-is,
                            // with no comparison.
                            if (idInfo == null)
                            {// 没有提供身份证信息，不进行人证比对,直接返回
                                r.Message = "没有身份证信息，不进行比对";
                                return r;
                            }
                            // A positive return is the feature length of the captured face; zero
                            // or below means extraction failed and the attempt is retried.
                            _ret_code = GetFeature(r.Result, out var faceFeature);
                            if (_ret_code > 0)
                            {
                                _ret_code = CompFeature(idFeature0, faceFeature);
                                // CompFeature's score is compared with the threshold: with score
                                // 75, a result of 80 is returned with Message "80", while 60
                                // disposes the bitmap and retries.
                                if (_ret_code < score)
                                {
                                    r.Result.Dispose();
                                    // 分数不够，继续尝试
                                    continue;
                                }
                                else
                                {
                                    r.Message = String.Format("{0}", _ret_code);
                                    BinocularCameraScore(_ret_code, "活检成功，比对通过", r.Result);
                                    return r;
                                }
                            }
                            else
                            {
                                // 特征提取失败，继续尝试
                                continue;
                            }
                        }
                    }

                } while (Tools.GetTimeStamp() < Interlocked.Read(ref BinocularCameraPromiseTimeEnd));
                // Reached only after the deadline passes; the score panel shows the timeout text
                // in either case.
                BinocularCameraScore("人证比对超时", null);
                // A deadline of 0 is set only by CancelBinocularCamera, so it reports
                // cancellation; any other value reports a timeout.
                return ToResponseResult.ToError<Bitmap>(Interlocked.Read(ref BinocularCameraPromiseTimeEnd)==0? "取消": "超时");

            }
            finally
            {
                // Cleanup runs on every exit path: it stops the frame task, drops the promise,
                // shuts the native library down, releases a pending canceller and marks the
                // session idle.
                if (_cancelToken != null && !_cancelToken.IsCancellationRequested)
                {
                    _cancelToken.Cancel();
                    _cancelToken = null;
                }
                lock (BinocularCameraPromiseLock)
                {
                    if (_binocularCameraPromise != null)
                    {
                        // Only a finished task is disposed; a still-pending one is just dropped
                        // from the field.
                        switch (_binocularCameraPromise.Task.Status)
                        {
                            case TaskStatus.RanToCompletion:
                            case TaskStatus.Canceled:
                            case TaskStatus.Faulted:
                                _binocularCameraPromise.Task.Dispose();
                                break;
                            default:
                                break;
                        }
                    }
                    _binocularCameraPromise = null;
                }
                try
                {
                    AutoBiopsyFace.AutoBiopsyFace.Stop();
                    try { AutoBiopsyFace.AutoBiopsyFace.Close(); } catch { }
                    try { AutoBiopsyFace.AutoBiopsyFace.Free(); } catch { }
                    // Completes the handshake that a thread blocked in CancelBinocularCamera is
                    // waiting on.
                    _cancelBinocularCameraBinocularCameraPromise?.TrySetResult(0);
                    // Resets the deadline to 1, the idle marker that CancelBinocularCamera checks.
                    Interlocked.Exchange(ref BinocularCameraPromiseTimeEnd, 1);
                }
                catch { }
            }
        }


        /// <summary>
        /// The current attempt's result slot, filled by BinocularCameraCallback and replaced under
        /// BinocularCameraPromiseLock by BinocularCamera.
        /// </summary>
        private static TaskCompletionSource<ResponseResult<Bitmap>> _binocularCameraPromise = null;
        private readonly static Object BinocularCameraPromiseLock = new Object();
        /// <summary>
        /// Holds three kinds of value: 1 means idle, 0 means cancellation was requested, any other
        /// value is the session deadline timestamp.
        /// </summary>
        private static long BinocularCameraPromiseTimeEnd = 1;
        /// <summary>
        /// Created by CancelBinocularCamera and completed in BinocularCamera's finally block, so
        /// the canceller waits for cleanup to finish.
        /// </summary>
        private static TaskCompletionSource<int> _cancelBinocularCameraBinocularCameraPromise = null;
        /// <summary>
        /// Returns immediately when no session is active; otherwise stops detection, sets the
        /// deadline to 0 so the loop ends after its current wait, and blocks until
        /// BinocularCamera's cleanup signals back.
        /// </summary>
        public void CancelBinocularCamera()
        {
            if (Interlocked.Read(ref BinocularCameraPromiseTimeEnd) == 1) return;

            _cancelBinocularCameraBinocularCameraPromise = new TaskCompletionSource<int>();

            AutoBiopsyFace.AutoBiopsyFace.Stop();
            Interlocked.Exchange(ref BinocularCameraPromiseTimeEnd, 0);
            _cancelBinocularCameraBinocularCameraPromise.Task.Wait();
            _cancelBinocularCameraBinocularCameraPromise = null;
        }

        /// <summary>
        /// Turns native detection events into the result of the current promise; TrySetResult means
        /// only the first outcome per promise counts and later events are ignored.
        /// </summary>
        void BinocularCameraCallback(Int32 nEventId, IntPtr jpgVis, Int32 len)
        {
            // Event 104 completes a still-pending promise with a cancel error; a finished promise
            // is left alone.
            if (nEventId == 104)
            {
                // DetectAsyn读取失败
                if (_binocularCameraPromise != null)
                {
                    switch (_binocularCameraPromise.Task.Status)
                    {
                        case TaskStatus.RanToCompletion:
                        case TaskStatus.Canceled:
                        case TaskStatus.Faulted:
                            break;
                        default:
                            _binocularCameraPromise?.TrySetResult(ToResponseResult.ToError<Bitmap>("活检取消"));
                            break;
                    }
                }
                return;
            }
            else if (nEventId == 102 || nEventId == 103)
            {
                // 超时
                _binocularCameraPromise?.TrySetResult(ToResponseResult.ToError<Bitmap>("活检失败：超时或未检测到人脸"));
                return;
            }
            // Any remaining event is treated as a capture whose JPEG is at jpgVis with len bytes;
            // a non-positive length becomes an error result.
            if (len <= 0)
            {
                _binocularCameraPromise?.TrySetResult(ToResponseResult.ToError<Bitmap>("活检成功：读取图像失败"));
                return;
            }
            Bitmap bmp = null;
            try
            {
                var jpg = new byte[len];
                // The native bytes are copied into a managed array before decoding; any exception
                // during copy or decode becomes an error result instead of escaping into the
                // native caller.
                Marshal.Copy(jpgVis, jpg, 0, len);
                bmp = Tools.ByteToBitmap(jpg);
                jpg = null;
            }
            catch 
            {
                _binocularCameraPromise?.TrySetResult(ToResponseResult.ToError<Bitmap>("活检成功：读取图像失败"));
                return;
            }
            if (bmp == null)
            {
                _binocularCameraPromise?.TrySetResult(ToResponseResult.ToError<Bitmap>("活检成功：读取图像失败"));
                return;
            }
            _binocularCameraPromise?.TrySetResult(ToResponseResult.ToSuccess(bmp));
        }

        /// <summary>
        /// Receives the latest value from TaiSDK.Init; a negative value is returned to the caller
        /// as the error code.
        /// </summary>
        private static int _faceFeatureSize = 0;
        private static object oLock = new object();
        // 提取特征
        public int GetFeature(Bitmap photo, out byte[] faceFeature)
        {
            // Each call runs Init, extraction and Free under oLock, so SDK use never overlaps
            // across threads. Returns the feature length, -1 for a null photo or null feature, or
            // Init's negative code.
            lock(oLock)
            {
                faceFeature = null;
                if (photo == null)
                    return -1;

                try
                {
                    _faceFeatureSize = TaiSDK.Init();
                    if (_faceFeatureSize < 0)
                    {
                        return _faceFeatureSize;
                    }
                    faceFeature = TaiSDK.GetFeature(photo);
                    return faceFeature == null ? -1 : faceFeature.Length;
                }
                finally
                {
                    TaiSDK.Free();
                }
            }
        }
        // 比较两个图片（传入图片数组）
        public int CompFeature(Bitmap photo, Bitmap photo2)
        {
            var _ret_code = 0;
            _ret_code = GetFeature(photo, out var _faceFeature);
            if (_ret_code < 0) return _ret_code;
            _ret_code = GetFeature(photo2, out var _faceFeature2);
            if (_ret_code < 0) return _ret_code;

            return CompFeature(_faceFeature, _faceFeature2); 
        }
        // 比较特征码（传入（特征码+特征码）
        public int CompFeature(byte[] faceFeature1, byte[] faceFeature2)
        {
            lock (oLock)
            {
                try
                {
                    _faceFeatureSize = TaiSDK.Init();
                    if (_faceFeatureSize < 0)
                    {
                        return _faceFeatureSize;
                    }
                    return TaiSDK.CompareFeature(faceFeature1, faceFeature2);
                }
                finally
                {
                    TaiSDK.Free();
                }
            }
        }

#region definitions
        /// <summary>
        /// Reply from api/Run: Result 0 means success, Body carries the payload or error text, and
        /// State holds the HTTP status when ApiRun reports a transport failure.
        /// </summary>
        public class Response
        {

            public int Result { get; set; }
            public long State { get; set; }
            public String Mime { get; set; }
            public String Body { get; set; }
            public Response()
            {
                Result = 0;
                State = 0;
                Mime = "application/json";
                Body = String.Empty;
            }
        }
        /// <summary>
        /// Command sent to api/Run: Type selects the command, Mode a sub-option, and Body any
        /// JSON-serializable value.
        /// </summary>
        public class Request
        {
            public String Type { get; set; }
            public String Mode { get; set; }
            public String Mime { get; set; }
            public Object Body { get; set; }
            public Request()
            {
                Type = "";
                Mode = "";
                Mime = "text/plain";
                Body = null;
            }
        }
#endregion
    }
}
