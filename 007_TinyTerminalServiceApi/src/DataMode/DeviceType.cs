/*
 * Lists the terminal's device kinds and maps each one to a fixed command name through the toString
 * extension.
 */
namespace TinyTerminalServiceApi.DataMode
{

    public enum DeviceType
    {
        //身份证读取器
        IdCard,
        /// <summary>
        /// An alias with the same value as IdCard, so both map to "ReadIdCard".
        /// </summary>
        IDCard = IdCard,
        //指纹仪
        Fingerprint,
        //识别盒
        HanWang,
        //人脸识别
        FaceCheck,
        //扫码盒
        ScanQr
    }

    public static class DeviceTypeToString
    {
        public static string toString(this DeviceType deviceType)
        {
            switch (deviceType)
            {
                case DeviceType.IdCard:
                    return "ReadIdCard";
                case DeviceType.Fingerprint:
                    return "ReadFingerprint";
                case DeviceType.HanWang:
                    return "HanWang";
                case DeviceType.FaceCheck:
                    return "FaceCheck";
                case DeviceType.ScanQr:
                    return "ScanQr";
                default:
                    // Only integers cast to DeviceType outside the declared values reach this case
                    // and get an empty string.
                    return "";
            }
        }
    }

}
