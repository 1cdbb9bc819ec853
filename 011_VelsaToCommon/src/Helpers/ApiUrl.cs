/*
 * Holds the relative endpoint paths that callers append to a configured base address to form
 * request URLs; each value starts with a slash and carries no scheme or host. Regions group the
 * paths by feature, and the leading segments show which server controller each reaches:
 * /api/ClientAPI/ for the print, scan, reader and user calls, /api/AssistantApi_Comm/ and
 * /api/AssistantApi_Project/ for the assistant calls, /api/ObveBex/ and /api/ZenriTix/ for two
 * parallel sets sharing most action names, and /ZNMQ/, /veritifySystem/ and /registerApi/ for
 * device-side services. The last group pairs startFlow paths with mqSystem result paths.
 * RTXCardReaderImp sends XX_StartRZBD once and then reads XX_GetRZBDResult repeatedly until a
 * final code arrives.
 */
namespace VelsaTo.Common.Helpers
{
    /// <summary>
    /// A static lookup with no instances, no methods and no state beyond these strings. A caller
    /// joins a property onto a base string, as RTXCardReaderImp does with CommonSetting.XT_MQ_IP +
    /// ApiUrl.XX_StartRZBD, and appends any query string itself. The base should therefore not end
    /// in a slash, since one that does produces a doubled '//' before the path.
    /// </summary>
    public static class ApiUrl
    {
        #region print
        /// <summary>
        /// Get-only auto-properties like this one are assigned once when the class is first used,
        /// and ordinary code cannot reassign them. Property names here often differ from the server
        /// action name: this one drops the Get prefix of GetCADFileByFWID. To trace a server action
        /// back to client code, search for the path text rather than the property name.
        /// </summary>
        public static string CADFileByFWID { get; } = "/api/ClientAPI/GetCADFileByFWID";

        /// <summary>
        /// The property is named CllFile but the server action is GetFile, so server logs for this
        /// call show the generic GetFile and nothing named Cll.
        /// </summary>
        public static string CllFile { get; } = "/api/ClientAPI/GetFile";

        /// <summary>
        /// Same split as CllFile: CllDataXML on the client resolves to the GetDataXML action on the
        /// server.
        /// </summary>
        public static string CllDataXML { get; } = "/api/ClientAPI/GetDataXML";

        /// <summary>
        /// PDF output is requested from the GetOfficeAsPdf action, so the property name speaks of
        /// printing while the path names an office-document fetch.
        /// </summary>
        public static string PrintByPDF { get; } = "/api/ClientAPI/GetOfficeAsPdf";

        /// <summary>
        /// XPS counterpart of PrintByPDF, mapped to GetOfficeFile. Nothing in this string marks the
        /// XPS format; the choice is made by using this property instead of PrintByPDF.
        /// </summary>
        public static string PrintByXPS { get; } = "/api/ClientAPI/GetOfficeFile";

        /// <summary>
        /// Read side of the SJCL pair. DelSJCL below removes through a separate action on the same
        /// prefix, and more SJCL paths live under /api/AssistantApi_Comm/ in the assistant region.
        /// </summary>
        public static string GetSJCL { get; } = "/api/ClientAPI/GetSJCL";

        /// <summary>
        /// Unlike its neighbours, this is a public static field rather than a get-only property.
        /// Any code can assign a new path to it at runtime, and code that lists the class's
        /// properties through reflection will not see it.
        /// </summary>
        public static string DelSJCL = "/api/ClientAPI/DelSJCL";

        #endregion

        #region scan
        /// <summary>
        /// Reads the scan-file list. The scan paths keep the /api/ClientAPI/ prefix of the print
        /// region and differ from it only in the final action segment.
        /// </summary>
        public static string GetScanFileList { get; } = "/api/ClientAPI/GetScanFileList";

        /// <summary>
        /// Here the property and the action match exactly (GetScanFile); it is the Save entries
        /// below that switch to a Set action name.
        /// </summary>
        public static string GetScanFile { get; } = "/api/ClientAPI/GetScanFile";

        /// <summary>
        /// The client says Save and the server says Set: SaveScanFile resolves to SetScanFile. The
        /// same rename holds for SavePersonPicture, SaveScanPhoto, SaveScanPhoto2 and SaveUserInfo.
        /// </summary>
        public static string SaveScanFile { get; } = "/api/ClientAPI/SetScanFile";

        /// <summary>
        /// Scan files have three delete actions: this unqualified one, ByName and ByCLID. Each has
        /// its own path, so changing which key a delete uses means changing the property, not
        /// adding a parameter to this path.
        /// </summary>
        public static string DelScanFile { get; } = "/api/ClientAPI/DelScanFile";

        /// <summary>
        /// Name-keyed delete, one of the three scan-file delete actions listed at DelScanFile.
        /// </summary>
        public static string DelScanFileByName { get; } = "/api/ClientAPI/DelScanFileByName";

        /// <summary>
        /// Plural in both the property and the action (DelScanFilesByCLID), unlike the two singular
        /// delete paths above it.
        /// </summary>
        public static string DelScanFilesByCLID { get; } = "/api/ClientAPI/DelScanFilesByCLID";

        /// <summary>
        /// Only a list read exists for Sqr in this class; no matching save or delete path is
        /// defined.
        /// </summary>
        public static string GetSqrList { get; } = "/api/ClientAPI/GetSqrList";

        /// <summary>
        /// Save-to-Set rename again: the server action is SetPersonPicture. The list version below
        /// keeps Save instead.
        /// </summary>
        public static string SavePersonPicture { get; } = "/api/ClientAPI/SetPersonPicture";

        /// <summary>
        /// An exception to the Save-to-Set pattern: the list save keeps Save in its action,
        /// SavePersonPictureList. Do not derive action names from property names when adding
        /// entries.
        /// </summary>
        public static string SavePersonPictureList { get; } = "/api/ClientAPI/SavePersonPictureList";

        /// <summary>
        /// Delete counterpart for person pictures. The matching list read, GetPersonPictureList,
        /// sits in the next region among the photo paths.
        /// </summary>
        public static string DelPersonPicture { get; } = "/api/ClientAPI/DelPersonPicture";
        #endregion

        #region scan
        /// <summary>
        /// A second region also labelled scan. It holds photo paths that mirror the scan-file ones
        /// above, with list, get, save and delete actions.
        /// </summary>
        public static string GetScanPhotoList { get; } = "/api/ClientAPI/GetScanPhotoList";

        /// <summary>
        /// Reads a single photo; both the property and the action are GetScanPhoto.
        /// </summary>
        public static string GetScanPhoto { get; } = "/api/ClientAPI/GetScanPhoto";

        /// <summary>
        /// Resolves to SetScanPhoto. SaveScanPhoto2 in the 现场影像 region is a separate action, not
        /// another form of this one.
        /// </summary>
        public static string SaveScanPhoto { get; } = "/api/ClientAPI/SetScanPhoto";

        /// <summary>
        /// Removes through DelScanPhoto. The numbered variant has its own DelScanPhoto2 path.
        /// </summary>
        public static string DelScanPhoto { get; } = "/api/ClientAPI/DelScanPhoto";

        /// <summary>
        /// Person-picture list read, placed in the photo region apart from SavePersonPicture and
        /// DelPersonPicture in the region above.
        /// </summary>
        public static string GetPersonPictureList { get; } = "/api/ClientAPI/GetPersonPictureList";

        #endregion

        #region 现场影像
        /// <summary>
        /// The suffix 2 is part of the server action name, SetScanPhoto2, so this path and
        /// SaveScanPhoto reach different actions on the same prefix.
        /// </summary>
        public static string SaveScanPhoto2 { get; } = "/api/ClientAPI/SetScanPhoto2";

        /// <summary>
        /// Delete partner of SaveScanPhoto2, again a distinct action from DelScanPhoto.
        /// </summary>
        public static string DelScanPhoto2 { get; } = "/api/ClientAPI/DelScanPhoto2";

        #endregion

        #region reader
        /// <summary>
        /// Save path for SFZXX data. RTXCardReaderImp fills an SFZXX model but does not call this
        /// path itself.
        /// </summary>
        public static string SaveSFZXX { get; } = "/api/ClientAPI/SaveSFZXX";

        /// <summary>
        /// The _JY suffix belongs to the action name, so this is a separate endpoint rather than a
        /// query option on SaveSFZXX.
        /// </summary>
        public static string SaveSFZXX_JY { get; } = "/api/ClientAPI/SaveSFZXX_JY";
        #endregion

        #region user
        /// <summary>
        /// Save-to-Set rename: the server action is SetUserInfo.
        /// </summary>
        public static string SaveUserInfo { get; } = "/api/ClientAPI/SetUserInfo";


        /// <summary>
        /// The action name mentions an external face-comparison service, yet the path goes to the
        /// /api/ClientAPI/ prefix on the same base as its neighbours, not to that service directly.
        /// </summary>
        public static string FaceCompareWithBaidu { get; } = "/api/ClientAPI/FaceCompareWithBaidu";

        /// <summary>
        /// Upload and the face login below are separate actions under the same prefix. Neither path
        /// contains a query string.
        /// </summary>
        public static string UploadFace { get; } = "/api/ClientAPI/UploadFace";

        public static string LivingFaceLogin { get; } = "/api/ClientAPI/LivingFaceLogin";

        /// <summary>
        /// Last /api/ClientAPI/ entry; the regions that follow switch to the assistant, ZNMQ,
        /// ObveBex, ZenriTix and device-flow prefixes.
        /// </summary>
        public static string CanOpenYW { get; } = "/api/ClientAPI/CanOpenYW";
        #endregion

        #region 业务办理助手
        /// <summary>
        /// 获取收件材料文件信息列表(业务办理助手)
        /// </summary>
        public static string GetSJCL_FileInfoList { get; } = "/api/AssistantApi_Comm/GetSJCL_FileInfoList";

        /// <summary>
        /// 保存收件材料上传签名电子文件(业务办理助手)
        /// </summary>
        public static string SaveSJCL_UploadFile { get; } = "/api/AssistantApi_Comm/SaveSJCL_UploadFile";

        /// <summary>
        /// 保存收件材料更新电子文件
        /// </summary>
        public static string SaveSJCL_EditFile { set; get; } = "/api/AssistantApi_Comm/SaveSJCL_EditFile";

        /// <summary>
        /// 获取用户Key信息
        /// </summary>
        public static string GetUser_KeyInfo { get; } = "/api/AssistantApi_Comm/GetUser_KeyInfo";
        #endregion

        #region 助手方法

        /// <summary>
        /// 办件摘要上传
        /// </summary>
        public static string CS_ZXDY_RECORD_UPLOAD { get; } = "/api/AssistantApi_Project/CS_ZXDY_RECORD_UPLOAD";
        #endregion

        #region 长沙面签（GalneBex）

        // 登记系统（HttpHelper.Origin）

        /// <summary>
        /// 业务信息
        /// </summary>
        public static string ZNMQIndexYwxx { get; } = "/api/ObveBex/IndexYwxx";

        /// <summary>
        /// 人员列表
        /// </summary>
        public static string ZNMQRyxxRylb { get; } = "/api/ObveBex/RyxxRylb";

        /// <summary>
        /// 问询对象
        /// </summary>
        public static string ZNMQWxxxWxdx { get; } = "/api/ObveBex/WxxxWxdx";

        /// <summary>
        /// 问询提示
        /// </summary>
        public static string ZNMQWxxxWxts { get; } = "/api/ObveBex/WxxxWxts";

        /// <summary>
        /// 问询列表
        /// </summary>
        public static string ZNMQWxxxWxlb { get; } = "/api/ObveBex/WxxxWxlb";

        /// <summary>
        /// 签章材料列表
        /// </summary>
        public static string ZNMQQzxxCllb { get; } = "/api/ObveBex/QzxxCllb";

        /// <summary>
        /// 签章材料XPS文件
        /// </summary>
        public static string CS_MC_GetXPS { get; } = "/api/AssistantApi_Project/CS_MC_GetXPS";

        // 面签前置服务（CS_MQ_QZServiceIP）

        /// <summary>
        /// 推送业务信息
        /// </summary>
        public static string ZNMQPushYWInfo { get; } = "/ZNMQ/PushYWInfo";

        /// <summary>
        /// 重置业务信息
        /// </summary>
        public static string ZNMQResetYWInfo { get; } = "/ZNMQ/ResetYWInfo";

        /// <summary>
        /// 按身份证号获取人证比对结果
        /// </summary>
        public static string GetRZDBResultBySFZH { get; } = "/ZNMQ/GetRZDBResultBySFZH";

        /// <summary>
        /// 发起问询
        /// </summary>
        public static string ZNMQStartWX { get; } = "/ZNMQ/StartWX";

        /// <summary>
        /// 获取问询结果
        /// </summary>
        public static string ZNMQGetWXResult { get; } = "/ZNMQ/GetWXResult";

        /// <summary>
        /// 推送材料签字
        /// </summary>
        public static string ZNMQSendPrintToSign { get; } = "/ZNMQ/SendPrintToSign";

        /// <summary>
        /// 取回签字材料
        /// </summary>
        public static string FetchPrintWithSign { get; } = "/ZNMQ/FetchPrintWithSign";

        /// <summary>
        /// 材料PDF列表
        /// </summary>
        public static string ZNMQShowPDFList { get; } = "/ZNMQ/ShowPDFList";

        /// <summary>
        /// 材料签字状态
        /// </summary>
        public static string GetPDFListSignZT { get; } = "/ZNMQ/GetPDFListSignZT";

        /// <summary>
        /// 面签留痕文件
        /// </summary>
        public static string GetMQTraceFile { get; } = "/ZNMQ/GetMQTraceFile";

        // 面签屏幕服务（CS_MQ_MQServiceIP）

        /// <summary>
        /// 面签屏幕投屏
        /// </summary>
        public static string MQTPShow { get; } = "/ZNMQ/MQTPShow";
        #endregion

        #region 办理助手

        /// <summary>
        /// 读取情况身份验证书
        /// </summary>
        public static string XX_DZQM_GetSPB { get; } = "/api/AssistantApi_Project/XX_DZQM_GetSPB";

        /// <summary>
        /// 保存情况身份验证书
        /// </summary>
        public static string XX_DZQM_SaveSPB { get; } = "/api/AssistantApi_Project/XX_DZQM_SaveSPB";

        /// <summary>
        /// 保存情况材料PDF文件
        /// </summary>
        public static string XX_File_Save { get; } = "/api/AssistantApi_Project/XX_File_Save";

        /// <summary>
        /// 北京CA在线签服务地址
        /// </summary>
        public static string XX_BJCA_SERVER { get; } = "/api/AssistantApi_Project/XX_BJCA_SERVER";

        /// <summary>
        /// 北京CA在线签关键原
        /// </summary>
        public static string XX_BJCA_KEYWORD { get; } = "/api/AssistantApi_Project/XX_BJCA_KEYWORD";

        /// <summary>
        /// 安证通在线签服务地址
        /// </summary>
        public static string XX_ANYSIGN_SERVER { get; } = "/api/AssistantApi_Project/XX_ANYSIGN_SERVER";

        /// <summary>
        /// 读取文件
        /// </summary>
        public static string TALNOTIX_DZQM_GetPDF { get; } = "/api/AssistantApi_Project/TALNOTIX_DZQM_GetPDF";

        /// <summary>
        /// 保存文件
        /// </summary>
        public static string TALNOTIX_DZQM_SavePDF { get; } = "/api/AssistantApi_Project/TALNOTIX_DZQM_SavePDF";

        /// <summary>
        /// 上传现场测量
        /// </summary>
        public static string TALNOTIX_XXCJ_Upload { get; } = "/api/AssistantApi_Project/TALNOTIX_XXCJ_Upload";

        /// <summary>
        /// 下载现场测量
        /// </summary>
        public static string TALNOTIX_XXCJ_Download { get; } = "/api/AssistantApi_Project/TALNOTIX_XXCJ_Download";

        /// <summary>
        /// 保存外来人员身份信息
        /// </summary>
        public static string TALNOTIX_GWQ_SAVE_SFZXX { get; } = "/api/AssistantApi_Project/TALNOTIX_GWQ_SAVE_SFZXX";

        /// <summary>
        /// 网签收费
        /// </summary>
        public static string TALNOTIX_YWPJ { get; } = "/api/AssistantApi_Project/TALNOTIX_YWPJ";




        #endregion

        #region 手机件助手

        /// <summary>
        /// 根据登记流水号获取手机端收件材料
        /// </summary>
        public static string ST_ROOM_GETSJCL { get; } = "/api/AssistantApi_Project/ST_ROOM_GETSJCL";

        /// <summary>
        /// 保存手机端收件材料
        /// </summary>
        public static string ST_ROOM_SAVESJCL { get; } = "/api/AssistantApi_Project/ST_ROOM_SAVESJCL";

        /// <summary>
        /// 根据业务编号获取手机端收件材料信息
        /// </summary>
        public static string ST_XKZ_GETSJCL { get; } = "/api/AssistantApi_Project/ST_XKZ_GETSJCL";

        /// <summary>
        /// 保存手机端收件材料信息
        /// </summary>
        public static string ST_XKZ_SAVESJCL { get; } = "/api/AssistantApi_Project/ST_XKZ_SAVESJCL";

        /// <summary>
        /// 获取手机端收件材料列表
        /// </summary>
        public static string ST_XKZ_GETFILELIST { get; } = "/api/AssistantApi_Project/ST_XKZ_GETFILELIST";

        /// <summary>
        /// CA服务器
        /// </summary>
        public static string TH_JITCA_SERVER { get; } = "/api/AssistantApi_Project/TH_JITCA_SERVER";
        #endregion

        #region 电子签章助手

        /// <summary>
        /// 读取PDF 文件
        /// </summary>
        public static string CZ_CASIGN_GetPDF { get; } = "/api/AssistantApi_Project/CZ_CASIGN_GetPDF";

        /// <summary>
        /// Save half of the CZ_CASIGN pair under /api/AssistantApi_Project/, matching
        /// CZ_CASIGN_GetPDF just above. It has no XML doc of its own.
        /// </summary>
        public static string CZ_CASIGN_SavePDF { get; } = "/api/AssistantApi_Project/CZ_CASIGN_SavePDF";
        #endregion

        #region 智能面签

        /// <summary>
        /// 获取业务信息
        /// </summary>
        public static string GetYwxx { get; } = "/api/ObveBex/GetYwxx";

        /// <summary>
        /// 获取人员信息
        /// </summary>
        public static string GetRylb { get; } = "/api/ObveBex/GetRylb";

        /// <summary>
        /// 获取问题列表
        /// </summary>
        public static string GetWxlb { get; } = "/api/ObveBex/GetWxlb";

        /// <summary>
        /// 获取问题信息
        /// </summary>
        public static string GetWxxx { get; } = "/api/ObveBex/GetWxxx";

        /// <summary>
        /// 写入回答
        /// </summary>
        public static string WriteWxResult { get; } = "/api/ObveBex/WriteWxResult";

        /// <summary>
        /// 重置智能面签信息
        /// </summary>
        public static string ResetMqxx { get; } = "/api/ObveBex/ResetMqxx";

        /// <summary>
        /// 校验面签打印
        /// </summary>
        public static string ZNMQPrintCheck { get; } = "/api/ObveBex/PrintCheck";

        /// <summary>
        /// 二代证材料信息
        /// </summary>
        public static string GetQzcllb { get; } = "/api/ObveBex/GetQzcllb";

        /// <summary>
        /// 获取问题子节点
        /// </summary>
        public static string GetWxdx { get; } = "/api/ObveBex/GetWxdx";

        /// <summary>
        /// 获取子节问题子节点
        /// </summary>
        public static string GetChildWxdx { get; } = "/api/ObveBex/GetChildWxdx";

        /// <summary>
        /// 获取面签信息
        /// </summary>
        public static string GetMQxx { get; } = "/api/ObveBex/GetMQxx";

        /// <summary>
        /// 面签结果更新
        /// </summary>
        public static string ZNMQWxjgbc { get; } = "/api/ObveBex/ZNMQWxjgbc";

        /// <summary>
        /// 问卷题
        /// </summary>
        public static string ZNMQWxxxWxhd { get; } = "/api/ObveBex/WxxxWxhd";

        /// <summary>
        /// 安测签字信息
        /// </summary>
        public static string AC_WriteQzxx { get; } = "/api/ObveBex/AC_WriteQzxx";

        /// <summary>
        /// 银市通签字信息
        /// </summary>
        public static string YST_WriteQzxx { get; } = "/api/ObveBex/YST_WriteQzxx";

        /// <summary>
        /// 认证比对日志
        /// </summary>
        public static string ZNMQRyxxRzxq { get; } = "/api/ObveBex/RyxxRzxq";
        /// <summary>
        /// 认证比对信息
        /// </summary>
        public static string WriteRzbdxx { get; } = "/api/ObveBex/WriteRzbdxx";

        /// <summary>
        /// 上传ftp文件
        /// </summary>
        public static string UploadFile { get; } = "/api/ObveBex/UploadFile";


        /// <summary>
        /// 下载ftp文件
        /// </summary>
        public static string DownloadFile { get; } = "/api/ObveBex/DownloadFile";

        /// <summary>
        /// 获取签字图片样式
        /// </summary>
        public static string GetQzsz { get; } = "/api/ObveBex/GetQzsz";

        #endregion
        #region NewXlh
        #region 智能面签(XX)
        /// <summary>
        /// 获取业务信息
        /// </summary>
        public static string XX_GetYwxx { get; } = "/api/ZenriTix/GetYwxx";

        /// <summary>
        /// 获取人员信息
        /// </summary>
        public static string XX_GetRylb { get; } = "/api/ZenriTix/GetRylb";

        /// <summary>
        /// 获取问题列表
        /// </summary>
        public static string XX_GetWxlb { get; } = "/api/ZenriTix/GetWxlb";

        /// <summary>
        /// 获取问题信息
        /// </summary>
        public static string XX_GetWxxx { get; } = "/api/ZenriTix/GetWxxx";

        /// <summary>
        /// 写入回答
        /// </summary>
        public static string XX_WriteWxResult { get; } = "/api/ZenriTix/WriteWxResult";

        /// <summary>
        /// 重置智能面签信息
        /// </summary>
        public static string XX_ResetMqxx { get; } = "/api/ZenriTix/ResetMqxx";

        /// <summary>
        /// 校验面签打印
        /// </summary>
        public static string XX_ZNMQPrintCheck { get; } = "/api/ZenriTix/PrintCheck";

        /// <summary>
        /// 二代证材料信息
        /// </summary>
        public static string XX_GetQzcllb { get; } = "/api/ZenriTix/GetQzcllb";

        /// <summary>
        /// 获取问题子节点
        /// </summary>
        public static string XX_GetWxdx { get; } = "/api/ZenriTix/GetWxdx";

        /// <summary>
        /// 获取子节问题子节点
        /// </summary>
        public static string XX_GetChildWxdx { get; } = "/api/ZenriTix/GetChildWxdx";

        /// <summary>
        /// 获取面签信息
        /// </summary>
        public static string XX_GetMQxx { get; } = "/api/ZenriTix/GetMQxx";

        /// <summary>
        /// 面签结果更新
        /// </summary>
        public static string XX_ZNMQWxjgbc { get; } = "/api/ZenriTix/ZNMQWxjgbc";

        /// <summary>
        /// 问卷题
        /// </summary>
        public static string XX_ZNMQWxxxWxhd { get; } = "/api/ZenriTix/WxxxWxhd";

        /// <summary>
        /// 安测签字信息
        /// </summary>
        public static string XX_WriteQzxx { get; } = "/api/ZenriTix/WriteQzxx";

        /// <summary>
        /// 认证比对日志
        /// </summary>
        public static string XX_ZNMQRyxxRzxq { get; } = "/api/ZenriTix/RyxxRzxq";
        /// <summary>
        /// 认证比对信息
        /// </summary>
        public static string XX_WriteRzbdxx { get; } = "/api/ZenriTix/WriteRzbdxx";

        /// <summary>
        /// 上传ftp文件
        /// </summary>
        public static string XX_UploadFile { get; } = "/api/ZenriTix/UploadFile";


        /// <summary>
        /// 下载ftp文件
        /// </summary>
        public static string XX_DownloadFile { get; } = "/api/ZenriTix/DownloadFile";

        /// <summary>
        /// 启动认证比对
        /// </summary>
        public static string XX_StartRZBD { get; } = "/veritifySystem/startFlow/operationIdcard";


        /// <summary>
        /// 启动问卷
        /// </summary>
        public static string XX_StartWX { get; } = "/veritifySystem/startFlow/operationInquiry";
       

        /// <summary>
        /// 获取认证比对结果
        /// </summary>
        public static string XX_GetRZBDResult { get; } = "/registerApi/mqSystem/getIdCardVerResult";

        /// <summary>
        /// 获取问卷结果
        /// </summary>
        public static string XX_GetWXResult { get; } = "/registerApi/mqSystem/synQuestionAnswer";

        /// <summary>
        /// 启动签字
        /// </summary>
        public static string XX_StarQZ { get; } = "/veritifySystem/startFlow/operationSignature";

        /// <summary>
        /// 获取签字结果
        /// </summary>
        public static string XX_GetQZResult { get; } = "/registerApi/mqSystem/synSignatureFiles";

        /// <summary>
        /// 启动采集材料
        /// </summary>
        public static string XX_StartScan { get; } = "/veritifySystem/startFlow/operationMaterial";

        /// <summary>
        /// 获取采集材料结果
        /// </summary>
        public static string XX_GetScanResult { get; } = "/registerApi/mqSystem/getMaterial";

        /// <summary>
        /// 获取签字图片样式
        /// </summary>
        public static string XX_GetQzsz { get; } = "/api/ZenriTix/GetQzsz";

        #endregion
        #endregion
    }
}
