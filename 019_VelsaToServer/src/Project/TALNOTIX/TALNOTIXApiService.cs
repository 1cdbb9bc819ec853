/*
 * Static wrapper around one shared TinyTerminalServiceApi instance for routing, login, speech,
 * device runs, QR scanning, the binocular camera, PDF signing, evaluation and video display. All
 * members except Init and CancelBinocularCamera go through Run, which first checks readiness up to
 * InitRetryNum times, then invokes the device call up to RunRetryNum times until it returns
 * Success. InitRetryNum is static state shared by all callers and is lowered after the first
 * successful call, so later readiness waits are much shorter.
 */
using VelsaTo.Common;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using TinyTerminalServiceApi;
using TinyTerminalServiceApi.DataInfo;
using TinyTerminalServiceApi.DataMode;

namespace VelsaTo.Server.Project.TALNOTIX
{
    /// <summary>
    /// 调用设备驱动功能
    /// </summary>
    public class TALNOTIXApiService
    {
        /// <summary>
        /// One instance for the whole process; every wrapper method and Run share it, so concurrent
        /// callers work on the same object.
        /// </summary>
        private static TinyTerminalServiceApi.TinyTerminalServiceApi terminalServiceApi = new TinyTerminalServiceApi.TinyTerminalServiceApi();

        /// <summary>
        /// 初始化重试次数
        /// </summary>
        static int InitRetryNum = 50;

        /// <summary>
        /// 功能操作重试次数
        /// </summary>
        static int RunRetryNum = 1;

        /// <summary>
        /// 返回主页
        /// </summary>
        /// <returns></returns>
        public static ResponseResult Home()
        {
            // Home is just the Home route, so it also passes through the readiness wait in Run.
            return Route(RouteType.Home);
        }

        /// <summary>
        /// 登录，获取工号信息
        /// </summary>
        /// <param name="userId">工号</param>
        /// <returns></returns>
        public static ResponseResult<StaffInfo> UserLogin(string userId)
        {
            return Run(() =>
            {
                return terminalServiceApi.UserLogin(userId);
            });
        }

        /// <summary>
        /// 初始化
        /// </summary>
        /// <returns></returns>
        public static ResponseResult Init()
        {
            // Asks the terminal directly: Run calls Init while the terminal is not ready, so going
            // through Run here would recurse without end when it never becomes ready.
            ResponseResult response = new ResponseResult();
            // Success only when IsReady is true at this moment; nothing is started or reset here.
            if (terminalServiceApi.IsReady())
            {
                response.Status = ResponseStatus.Success;
            }
            else
            {
                response.Status = ResponseStatus.Failure;

            }
            return response;
        }

        /// <summary>
        /// 获取服务评价参数
        /// </summary>
        /// <returns></returns>
        public static ResponseResult<ServiceEvaluationInfoResult> GetServiceEvaluation()
        {
            return Run(() =>
            {
                return terminalServiceApi.GetServiceEvaluation();
            });
        }

        /// <summary>
        /// 路由
        /// </summary>
        /// <param name="routeType"></param>
        /// <returns></returns>
        public static ResponseResult Route(RouteType routeType)
        {
            return Run(() =>
            {
                return terminalServiceApi.Route(routeType);
            });
        }

        /// <summary>
        /// 文字转语音
        /// </summary>
        /// <returns></returns>
        public static ResponseResult TTS(string msg)
        {
            return Run(() =>
            {
                return terminalServiceApi.TTS(msg);
            });
        }

        /// <summary>
        /// 调用设备
        /// </summary>
        /// <param name="deviceType"></param>
        /// <returns></returns>
        public static ResponseResult<object> RunDevice(DeviceType deviceType, string param = "")
        {
            return Run(() =>
            {
                // The terminal result is cast to ResponseResult<object>; callers such as the ID
                // card reader cast Result further to the concrete type.
                return (ResponseResult<object>)terminalServiceApi.RunDevice(deviceType, param);
            });
        }

        /// <summary>
        /// 提交服务评价参数数据
        /// </summary>
        /// <param name="serviceEvaluationInfo"></param>
        /// <returns></returns>
        public static ResponseResult ServiceEvaluation(ServiceEvaluationInfo serviceEvaluationInfo)
        {
            return Run(() =>
            {
                return terminalServiceApi.ServiceEvaluation(serviceEvaluationInfo);
            });
        }

        /// <summary>
        /// 调用双目摄像头
        /// </summary>
        /// <returns></returns>
        public static ResponseResult <Bitmap> BinocularCamera(Control hWnd, IdInfo idInfo, int timeOut = 30, int score = 75, bool updw = false)
        {
            // Handle is read before the call; in WinForms reading Handle creates the window if it
            // does not exist yet, so the terminal receives a real window handle.
            GC.KeepAlive(hWnd);
            GC.KeepAlive(hWnd.Handle);
            return Run(() =>
            {
                return terminalServiceApi.BinocularCamera(hWnd.Handle, idInfo, timeOut, score, updw);
            });
        }
        /// <summary>
        /// 取消双目摄像头操作
        /// </summary>
        public static void CancelBinocularCamera()
        {
            // Runs outside Run, so cancelling neither waits for readiness nor retries, and its
            // result is not returned.
            terminalServiceApi.CancelBinocularCamera();
        }

        /// <summary>
        /// 浏览电子卷宗
        /// </summary>
        /// <param name="pdfPath"></param>
        /// <param name="pdfType"></param>
        /// <param name="opType"></param>
        /// <param name="outTime"></param>
        /// <param name="paramsJson"></param>
        /// <returns></returns>
        public static ResponseResult<List<SignaturePdfData>> SignaturePDF(string pdfPath, string pdfType, int opType, int outTime, string paramsJson = null)
        {
            return Run(() =>
            {
                return terminalServiceApi.SignaturePDF(pdfPath, pdfType, opType, outTime, paramsJson);
            });
        }

        /// <summary>
        /// 调用二维码扫描
        /// </summary>
        /// <returns></returns>
        public static ResponseResult<object> ScanQrCode(int timeout)
        {
            return Run(() =>
            {
                return (ResponseResult<object>)terminalServiceApi.ScanQrCode(timeout);
            });
        }

        /// <summary>
        /// 视频播报
        /// </summary>
        /// <param name="bmp"></param>
        /// <returns></returns>
        public static ResponseResult VideoShow(Image bmp=null)
        {
            return Run(() =>
            {
                return terminalServiceApi.VideoShow(bmp);
            });
        }

        /// <summary>
        /// 统一执行
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="func"></param>
        /// <returns></returns>
        private static T Run<T>(Func<T> func) where T : ResponseResult
        {
            try
            {
                // With InitRetryNum at 50 the terminal is checked up to 50 times back to back with
                // no pause, leaving as soon as IsReady is true; if it never becomes ready the
                // device call below is still made.
                if (!terminalServiceApi.IsReady())
                {
                    for (int i = 0; i < InitRetryNum; i++)
                    {
                        Init();
                        if (terminalServiceApi.IsReady())
                        {
                            break;
                        }
                    }
                }
                T response = default(T);
                for (int i = 0; i < RunRetryNum; i++)
                {
                    response = func();
                    if (response.Status == ResponseStatus.Success)
                    {
                        // After any success the readiness budget drops to RunRetryNum, e.g. from
                        // 50 to 1, and nothing in this class raises it again.
                        InitRetryNum = RunRetryNum;
                        break;
                    }
                }
                if (response == null)
                {
                    // A null response is replaced by the error result from
                    // ToResponseResult.ToError, cast to T.
                    return (T)ToResponseResult.ToError("调用设备功能失败");
                }
                return response;
            }
            catch (Exception ex)
            {
                throw ex;
            }

        }

    }
}
