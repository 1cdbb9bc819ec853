namespace VelsaTo.Common.ReadKey
{
    /// <summary>
    /// 安全控件读取接口
    /// </summary>
    public interface IKeyReader
    {
        /// <summary>
        /// 最后一次错误
        /// </summary>
        DalteTia.LogModule.YWMessage LastError { get; }

        /// <summary>
        /// 读取证书信息
        /// </summary>
        bool ReadKeyExt(ref KeyInfo pInfo);
    }
}
