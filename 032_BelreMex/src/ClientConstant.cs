/*
 * Collects, as compile-time constants, the string codes that name request types and service
 * operations, plus two size values. Codes are compared as text, so callers must send exactly these
 * strings. Several names share one value, so a value alone does not always tell which name a
 * caller used.
 */
namespace BelreMex
{
    /// <summary>
    /// Declared without an access modifier, so the class is internal and these constants are
    /// visible only inside the same assembly.
    /// </summary>
    class ClientConstant
    {
        /// <summary>
        /// Code in this section does not read this constant. DRADATIAClientMessage encodes strings with
        /// Encoding.Default, which is the system ANSI code page.
        /// </summary>
        public const string CODING = "UTF-8";

        /// <summary>
        /// Four bytes matches the length prefix that BitConverter.GetBytes(int) produces in
        /// DRADATIAClientMessage.
        /// </summary>
        public const int CONTEXT_LENGTH_SIZE = 4;

        public const int HEADER_SIZE = 1024;

         /// <summary>
         /// Each request code is a decimal string, not an int, so matching is by exact text: "1"
         /// matches REQUEST_TYPE_PDFSIGN but "01" or "1 " does not. The values from here on skip
         /// "22" and "27".
         /// </summary>
         public const string REQUEST_TYPE_PDFSIGN = "1";// PDF签名
		
	    public const string REQUEST_TYPE_PDFVERIFIY = "2";// PDF验签
		
	    public const string REQUEST_TYPE_TEMPLATE = "3";// PDF模板签名
		
	    public const string REQUEST_TYPE_TEMPLATE_SIGN = "4";// PDF模板签名
		
	    public const string REQUEST_TYPE_PDFSPEEDSIGN = "5";// PDF 快速签名
		
	    public const string REQUEST_TYPE_BARCODE_PDF = "6";// PDF+条码
		
	    public const string REQUEST_TYPE_BARCODE_XML = "7";// XML+条码
		
	    public const string REQUEST_TYPE_BARCODE_IMG = "8";// 图片类型+条码
		
	    public const string REQUEST_TYPE_BARCODE_SIGN_XML = "9";// XML+条码+盖章
		
	    public const string REQUEST_TYPE_BARCODE_SIGN_PDF = "10";// PDF+条码+盖章
		
	    public const string REQUEST_TYPE_EXPORTXMLDATA = "11";
		
	    public const string REQUEST_TYPE_WORDSIGN = "12";
		
	    public const string REQUEST_TYPE_INVOICE_TEMPLATE_SIGN = "13";// 客户端电子发票签章
		
	    public const string REQUEST_TYPE_CLIENT_DIGEST = "14";// 原文摘要方式签章
		
	    public const string REQUEST_TYPE_CLIENT_SIGN = "15";// 摘要方式签章
		
	    public const string REQUEST_TYPE_BARCODE_SIGN_WORD = "16";// word+条码+盖章
		
	    public const string REQUEST_TYPE_BARCODE_SEAL = "17";// 印章+条码
		
	    public const string REQUEST_TYPE_BARCODE_VERIFY = "18";// 条码客户端条码验签
		
	    public const string REQUEST_TYPE_PDF_TO_IMAGES = "19";// PDF转图片
		
	    public const string REQUEST_TYPE_IMAGESSIGN = "20";// 图片格式签章
		
	    public const string REQUEST_TYPE_MULTIPAGE_IMAGESSIGN = "21";// 图片多页盖章印文
		
	    public const string REQUEST_TYPE_MULTIPAGE_PDFSIGN = "23";// pdf多页盖章印文
		
	    public const string REQUEST_TYPE_PDFFORMVERIFIY = "24";// pdf表单校验
		
	    public const string REQUEST_TYPE_QUERY_PDFINFO = "25";// 查询pdf信息
		
	    public const string REQUEST_TYPE_PDFXMLVERIFIY = "26";// pdf验xml表单盖章完整性

	    /// <summary>
	    /// Codes 28 to 31 follow here, while 34 to 40 appear further down among the OFD and cloud
	    /// seal entries; the order of declaration has no effect on const values.
	    /// </summary>
	    public const string REQUEST_TYPE_CLIENTPARAMSIGN = "28";
		
	    public const string REQUEST_TYPE_GENSIGNFIELD_PDF = "29";// 生成pdf电子印章域
		
	    public const string REQUEST_TYPE_GENSIGNFIELD_XML = "30";// 生成XML电子印章域
		
	    public const string REQUEST_TYPE_CLIENTPARAMSIGNBYKEYWORD = "31";
		
	    public const string REQUEST_TYPE_CLEARSIGNATURE = "32";//清除签名
		
	    public const string REQUEST_TYPE_TEMPLATE_BARCODE_SIGN = "33";
		
	    public const string REQEUST_TYPE_VERIFY_WITH_ANYSIGN = "41";//universign验签接口
		
	    public const string REQUEST_TYPE_EXPORTXFAXMLDATA = "42";
		
	    public const string REQUEST_TYPE_PDFSIGNIMAGE = "43";// pdf转图集合盖章
		
	    public const string REQUEST_TYPE_CLIENT_DIGEST_IMAGENO = "44";// 原文摘要方式绘制印章图片签章
		
	    public const string REQUEST_TYPE_BATCHPDFSIGN = "45";// 批量PDF签名
		
	    public const string REQUEST_TYPE_CLIENT_SELECTLIST_PARAM = "46";// 客户端参数切换
		
	    public const string REQUEST_TYPE_CLIENT_ACROSSPAGE_PARAM = "47";// 客户端参数切换跨页签章
		
	    public const string REQUEST_TYPE_PDFSIGN_ALLKEYWORD = "48";// 客户端关键字签名

	    public const string REQUEST_TYPE_CLIENT_DOWNLOAD_IMAGENO = "49";
		
	    public const string REQUEST_TYPE_ANYWRITE_PDF_ENCPACKAGE = "2000";// 任意写生成对应标准格式PDF密文包
		
	    public const string REQUEST_TYPE_ANYWRITE_PDF_FACADE_SIGN = "2001";// 任意写生成盖章不盖章的pdf结果（PDF二合一固定坐标盖章）
		
	    /// <summary>
	    /// Holds "6001", the same text as P2P_CHALLENGE_LIST below; a switch on the code cannot
	    /// list both as case labels, since duplicate constant labels do not compile, and an
	    /// equality test matches either name.
	    /// </summary>
	    public const string REQUEST_TYPE_ANYWRITE_CHALLENGECODE_GENERATE = "6001";// 获取任意写的32随机挑战码（摘要） 用来制作密钥对
		
	    /// <summary>
	    /// Shares "6002" with P2P_CHALLENGECODE_LIST_PDF, so the two are interchangeable wherever
	    /// the code is only compared as text.
	    /// </summary>
	    public const string REQUEST_TYPE_ANYWRITE_CHALLENGECODE_SIGN = "6002";// 获取任意写的32挑战原文（摘要）的签名结果（挑战码验签接口）

	    public const string P2P_CHALLENGE_LIST = "6001";

	    public const string P2P_CHALLENGECODE_LIST_PDF = "6002";

	    public const string busi_img_sign_with_unit = "6003";

	    /// <summary>
	    /// Together with the three entries above, this completes the run "6000" to "6003".
	    /// </summary>
	    public const string GET_UString = "6000";
		
	    public const string REQUEST_TYPE_CLOUDSEALUPLOADDOC = "38";// 云印章文档存储
		
	    public const string REQUEST_TYPE_CLOUDSEALCOMMITSIGN = "39";// 云印章文档盖章
		
	    public const string REQUEST_TYPE_CLOUDDEALPDFSIGN = "40";// 云印章PDF签名
		
	    /// <summary>
	    /// "2101" sits next to DRADATIA_GET_TIMESTAMP_BY_P7SIGNVALUE ("2102") and
	    /// DRADATIA_VERIFY_TIMESTAMP ("2103") in value, though they are declared far apart.
	    /// </summary>
	    public const string REQUETS_TYPE_ANYWRITE_GET_SERVER_TIME = "2101";// 获取服务器的时间
		
	    /// <summary>
	    /// DRADATIA_GET_ONCE_CERT has the same value, "3201".
	    /// </summary>
	    public const string REQUEST_TYPE_ANYWRITE_ONCE_CERT = "3201";// 获取一次证书和签章的时间抓换包
		
	    /// <summary>
	    /// Shares "4001" with P2P_GETCODE_CACHESIGNINFO, and the next constant shares "4002" with
	    /// P2P_VERIFY_SIGNPDF, so code that receives "4001" or "4002" cannot tell by value which
	    /// name was meant.
	    /// </summary>
	    public const string REQUEST_TYPE_ANYWRITE_DATA_ENCPACKAGE = "4001";// 制作数据的文件密文包（缩略图文件密文包)返回文件路径
		
	    public const string REQUEST_TYPE_ANYWRITE_DATA_SIGNPACKAGE = "4002";// 制作数据的文件签名结果（SHAwithRSA）
		
	    public const string REQUEST_TYPE_ANYSIGN_ENCPACKAGE = "3001";// 获取PDF签名的密文包
		
	    // OFD签章
		
	    public const string REQUEST_TYPE_OFDSIGN = "101";
		
	    public const string REQUEST_TYPE_OFDVERIFIY = "102";
		
	    public const string REQUEST_TYPE_OFDCLIENTPARAMSIGN = "103";
		
	    public const string REQUEST_TYPE_OFDKEYWORDSIGN = "104";
		
	    public const string REQUEST_TYPE_BARCODE_OFD = "106";
		
	    public const string REQUEST_TYPE_BARCODE_SIGN_OFD = "110";
		
	    public const string REQUEST_TYPE_HTMLSIGN = "113";
		
	    public const string REQUEST_TYPE_CLIENTBYSEALRULE = "114";
		
	    public const string REQUEST_TYPE_MULTICLIENTPARAMBYSEALRULE = "35";
		
	    public const string REQUEST_TYPE_CLIENTPARAMBYSEALRULE = "34";
		
	    public const string REQUEST_FORM_SINGLE_SIGN_PARM = "112";
		
	    public const string REQUEST_FORM_FIELDS_SIGN_SEAL = "111";
		
	    public const string REQUEST_GENERATE_SEAL_IMAGE = "52";
		
	    public const string PDF_GENERATE_DOC = "2602";
		
	    public const string PDF_BATCH_SIGN = "2600";
		
	    public const string PDF_BATCH_VERIFY = "2601";
		
	    public const string REQUEST_TYPE_SIGNSEAL_STATUS = "37";
		/// <summary>
		/// "36" and "37" fill the gap between the seal rule codes "34"/"35" and the cloud seal
		/// codes "38" to "40".
		/// </summary>
		public const string REQUEST_TYPE_PDFVIEW = "36";// PDF预览效果图
		public const string REQUEST_WATERMARK_PDF = "115";
		public const string REQUEST_P1_DATA_SIGN = "50";// 获取业务数据签名结果（不需要其他参加如token等）
		public const string REQUEST_P1_DATA_VERIFY = "51";// 验证业务数据签名结果证书完成不需要别的参加如token等
		/// <summary>
		/// Codes "5001" to "5010" are all distinct from "5000", which
		/// DRADATIA_PC_GET_ANY_WRITE_SIGN_DECRPT_INFO uses further down.
		/// </summary>
		public const string GET_DATA_SIGN_INFO_CCODE = "5001";
		public const string VERIFY_DATA_SIGN_INFO_CCODE = "5002";
		public const string GET_WEB_SIGN_INFO_CCODE = "5003";
		public const string VERIFY_WEB_SIGN_INFO_CCODE = "5004";
		public const string GET_PRO_DATA_SIGN_INFO_CCODE = "5005";
		public const string VERIFY_PRO_DATA_SIGN_CCODE = "5006";
		public const string GET_PRO_TIME_SIGN_INFO_CCODE = "5007";
		public const string VERIFY_PRO_TIME_SIGN_INFO_CCODE = "5008";
		public const string GET_PRO_CERT_EXT_INFO_CCODE = "5009";
		public const string GET_DATA_SIGN_INFO_BY_PLANDATA_CCODE = "5010";
		/// <summary>
		/// The P2P codes cover "4001" to "4008", with "4008" declared first; "4001" and "4002"
		/// repeat values already used by the ANYWRITE data package codes above.
		/// </summary>
		public const string P2P_RE_GET_CCODE = "4008";		
	    // 重新获取signinfo串码
		public const string P2P_GETCODE_CACHESIGNINFO = "4001";		
	    // 获取CODE串码
		public const string P2P_VERIFY_SIGNPDF = "4002";		
	    // 同批次PDF验签
		public const string P2P_VERIFY_ASIGN_UNITSIGN_PDF = "4003";		
	    // 代理签名验证单位签署PDF
		public const string P2P_SIGN_PDF = "4004";		
	    // 用户自己证书签署
		public const string P2P_GEN_AGENT_CERT = "4005";		
	    // 生成代理证书
		public const string P2P_AGENT_CERT_SIGNPDF = "4006";		
	    // 代理证书签署和代理一次证书签署
		public const string P2P_GET_SIGNPDF_INFO = "4007";		
	    // E签名签名获取pdf和指纹信息接口
	    public const string DRADATIA_GET_SIGN_PDF_BY_INDEX_ID = "3005";// 根据唯一主键是获取签名信息
		public const string DRADATIA_GET_INDEX_PDF_ANY_WRITE_SIGN = "3004";// 根据唯一代理证书主键和任意输入文件签名
		public const string DRADATIA_GET_PDF_ANY_WRITE_SIGN_INSIDE = "3003";// 内部调用获取pdf签名信息的方法
		public const string DRADATIA_GET_ONCE_CERT = "3201";// 获取一次证书
		public const string PDF_GETCERTREQ_ESS = "2505";// 启用数据库证书表请求参数
		public const string PDF_SIGNEBYMAKPDF_ESS = "2503";// 制作PDF签名
		
    /// <summary>
    /// Its trailing comment matches the next line's, but the values differ, "3102" here and "3002"
    /// there, so the two are separate codes.
    /// </summary>
    public const string DRADATIA_GET_P10 = "3102";// 制作P10
		public const string DRADATIA_GET_P10_REQ = "3002";// 制作P10
		public const string DRADATIA_PC_GET_ANY_WRITE_SIGN_DECRPT_INFO = "5000";// PC任意写CLUBB签名解密接口
		/// <summary>
		/// No other name in this class uses "4000", unlike "4001" and "4002".
		/// </summary>
		public const string DRADATIA_PC_GET_SERVER_CONFIG_FILE = "4000";
		/// <summary>
		/// Each value from "3000" to "3008" is used once in this class, spread over
		/// REQUEST_TYPE_ANYSIGN_ENCPACKAGE and the DRADATIA names.
		/// </summary>
		public const string DRADATIA_GET_PDF_ANY_WRITE_SIGN_BY_OBJECT = "3000";// 获取PDF签名信息（改进原有属性相同的签名P1）（可以多选签名属性）
		public const string DRADATIA_GET_PDF_ANY_WRITE_SIGN_BY_OBJECT_LIST = "3006";//添加了一次性证书属性（20150606）
		public const string DRADATIA_SAVE_SIGN_PDF = "3202";// 在内部制作并保存签名的PDF信息P1(最外层）
		public const string DRADATIA_GET_SIGN_DATA = "3103";// 服务端新增数据签名接口
		public const string DRADATIA_GET_SIGN_DATA_BIND_RADK = "3101";// 服务端新增数据签名接口
		public const string DRADATIA_GET_PDF_ANY_WRITE_SIGN_FOR_TB_WEIXIN = "7000";// 获取PDF签名信息（为了淘宝微信PC端）

		//新增单证书签名服务端一次证书+自建服务器证书
		public const string DRADATIA_ONCESIGN_AND_SERVERSIGN = "3204";
		public const string DRADATIA_GET_PDF_ONCE_ANY_WRITE_SIGN = "3203";// 在内部制作并保存签名的PDF信息P1（使用一次证书）(最外层）
		public const string DRADATIA_GET_TIMESTAMP_BY_P7SIGNVALUE = "2102";// 获取时间戳通过P7值
		public const string DRADATIA_VERIFY_TIMESTAMP = "2103";// 服务端验证时间戳
		//20150724增加私钥应用模式
		public const string DRADATIA_GET_PDF_ANY_WRITE_SIGN_BY_OBJECT_LIST_PROTO = "3008";// 预调用:以证书私钥的方式进行签名P1(最外层）（分次请求签名）
		public const string DRADATIA_GET_PDF_ANY_WRITE_SIGN_BY_OBJECT_PROTO = "3007";// 以证书私钥的方式进行签名P1(最外层）（一次返回签名结果）
/// <summary>
/// These 2500-range codes, together with "2503" and "2505" above, cover "2501" to "2508" with no
/// duplicate values; several carry the same trailing comment yet differ in value.
/// </summary>
public const string PDF_GENERATEPDF_LIST_SIGN = "3205";// 批量生成多个pdf文件模板并执行签名
		public const string PDF_SIGN_TELECOM_BEIJING = "2508";// 流式接口
		public const string PDF_SIGNEBYMAKPDF_ESS_ENC_ONETIME = "2507";// 流式接口
		public const string PDF_SIGNPDFNOONCECERT_ESS = "2506";// 流式接口
		public const string PDF_SIGNEBYPARAMETER_ESS = "2504";// 流式接口
		public const string PDF_SIGNEBYPARAMETER_KEYWORD = "2501";// 参数签名关键字
		public const string PDF_SIGNEBYPARAMETER_MAKPDF = "2502";// 参数签名
    }
}
