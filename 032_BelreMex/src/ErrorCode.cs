/*
 * Lists status codes as strings, matching the string statusCode fields of ChannelMessage and
 * ClientSignBean.
 */
namespace BelreMex
{
    class ErrorCode
    {
         public const string SUCCESS = "200"; // 成功
	public const string PARSING_ERROR = "310"; // 解析异常
	public const string PARAMETER_ERROR = "300"; // 参数错误
	public const string PARAMETER_LENGTH_ERROR = "308"; // 参数长度错误
	public const string PARAMETER_IMAGE_ERROR = "309"; // 图片无法读取
	public const string REQUEST_TIMEOUT_ERROR = "408"; // 请求超时
	public const string CONNECT_TIMEOUT_ERROR = "400"; // 连接超时
	/// <summary>
	/// Shares "700" with FILE_SIZE_EXCEED_LIMIT, so a status of "700" alone cannot tell which of
	/// the two applies.
	/// </summary>
	public const string HEADPARAM_LENGTH_ERROR = "700"; // 报文头超限
	public const string FILE_SIZE_EXCEED_LIMIT = "700"; // 文件过大
		public const string SEALTEXT_SIZE_MAX = "702";
		public const string FILE_COUNT_EXCEED_LIMIT = "701"; // 文件数量过多
		public const string PDFSERVERVERIFY_ERROR = "6007"; // pdf验签错误
    }
}
