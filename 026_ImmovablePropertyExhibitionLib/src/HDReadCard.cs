/*
 * Reads identity-card data from a card reader through native calls in HDstdapi.dll and UnPack.dll
 * and turns it into an Info object. The constructor opens port 1001, and FindCard, Read and Free
 * all work against that same port. Read selects the card and then takes one of two paths. With
 * fingerprints, the native call fills text buffers and the photo arrives as hex text. Without
 * them, a byte block is decoded as UTF-16 and cut at fixed character offsets, and the photo is
 * unpacked by Unpack. Whenever Read ends with a non-null Info, a finally block serializes it to
 * JSON and uploads it, and Folk converts ethnic-group names to codes and back.
 */
using Newtonsoft.Json;
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace ImmovablePropertyExhibitionLib {

    public class HDReadCard : ID {
        /// <summary>
        /// Returns 0 when the port opens; Init turns that into true and any other code into false.
        /// </summary>
        [DllImport("HDstdapi.dll")]
        private static extern int HD_InitComm(int iPort);     // 打开设备

        [DllImport("HDstdapi.dll")]
        private static extern int HD_CloseComm(int iPort);     // 关闭设备

        [DllImport("HDstdapi.dll")]
        private static extern int HD_GetCOMBaud(ref uint[] puiBaudRate);

        [DllImport("HDstdapi.dll")]
        private static extern int HD_SetCOMBaud(uint uiCurrBaud, uint uiSetBaud);

        [DllImport("HDstdapi.dll")]
        private static extern int HD_Authenticate();// 寻卡
        [DllImport("HDstdapi.dll")]
        private static extern int HD_ID_SelectIDCard();// 选卡
        /// <summary>
        /// Fills both caller-allocated arrays; Read passes a 77725-byte photo buffer and a 256-byte
        /// text buffer, so the native side writes into memory sized by the caller.
        /// </summary>
        [DllImport("HDstdapi.dll")]
        private static extern int HD_Read_IDInfo([MarshalAs(UnmanagedType.LPArray)] Byte[] pBmpData, [MarshalAs(UnmanagedType.LPArray)] Byte[] BaseMsgData);

        [DllImport("HDstdapi.dll")]
        private static extern int HD_Read_IDFPInfo([MarshalAs(UnmanagedType.LPArray)] Byte[] pFingerData, [MarshalAs(UnmanagedType.LPArray)] Byte[] pBmpData, [MarshalAs(UnmanagedType.LPArray)] Byte[] BaseMsgData);
        [DllImport("HDstdapi.dll")]
        private static extern int HD_Read_BaseFPMsg([MarshalAs(UnmanagedType.LPArray)] Byte[] pFingerData, String pBmpFile, [MarshalAs(UnmanagedType.LPArray)] Byte[] pName, [MarshalAs(UnmanagedType.LPArray)] Byte[] pSex, [MarshalAs(UnmanagedType.LPArray)] Byte[] pNation, [MarshalAs(UnmanagedType.LPArray)] Byte[] pBirth, [MarshalAs(UnmanagedType.LPArray)] Byte[] pAddress, [MarshalAs(UnmanagedType.LPArray)] Byte[] pCertNo, [MarshalAs(UnmanagedType.LPArray)] Byte[] pDepartment, [MarshalAs(UnmanagedType.LPArray)] Byte[] pEffectData, [MarshalAs(UnmanagedType.LPArray)] Byte[] pExpire);//读二代证基本信息

        /// <summary>
        /// Each StringBuilder's capacity is the room the native call gets for that field; Read
        /// gives 100 characters to most fields, 400 to the address and 77725 to the photo text.
        /// </summary>
        [DllImport("HDstdapi.dll")]
        public static extern int HD_Read_BaseFPInfo(
        [MarshalAs(UnmanagedType.LPArray)] Byte[] pFingerData,                                   
        System.Text.StringBuilder pBmpData,
        System.Text.StringBuilder pName,
        System.Text.StringBuilder pSex,
        System.Text.StringBuilder pNation,
        System.Text.StringBuilder pBirth,
        System.Text.StringBuilder pAddress,
        System.Text.StringBuilder pCertNo,
        System.Text.StringBuilder pDepartment,
        System.Text.StringBuilder pEffectData,
        System.Text.StringBuilder pExpire);//读二代证基本信息

        /// <summary>
        /// Read passes the raw photo bytes as the first argument and a 38862-byte output array as
        /// the second, then converts that output to a Bitmap.
        /// </summary>
        [DllImport(@"UnPack.dll")]
        public static extern int Unpack(Byte[] pBmp, Byte[] bmp);//二代证照片解压方法
        /// <summary>
        /// Turns a native return code into its message, for example -5 into the card-search failure
        /// text; any code not listed returns an empty string.
        /// </summary>
        public override string GetErrMes(int ret) {
            switch (ret) {
                case 0:
                    return "执行成功";
                case -1:
                    return "设备连接错";
                case -2:
                    return "设备未建立连接(没有执行打开设备函数)";
                case -3:
                    return "(动态库)加载失败";
                case -4:
                    return "(发给动态库的)参数错";
                case -5:
                    return "寻卡失败";
                case -6:
                    return "选卡失败";
                case -7:
                    return "读卡失败";
                case -8:
                    return "读取追加信息失败";
                case -9:
                    return "读取追加信息失败";
                case -10:
                    return "管理通信失败";
                case -11:
                    return "检验通信失败";
                case -12:
                    return "管理通信模块不支持获取指纹";
                case -999:
                    return "其他异常错误";
            }
            return "";
        }
        /// <summary>
        ///串口参数，只用1001  1002  1003  1004这4个参数，其他不要使用
        /// </summary>
        private int iPort = 1001;
        /// <summary>
        /// Opens the port as soon as the object exists; the bool from Init is not kept, so a caller
        /// that needs to know whether the device opened has to call Init itself.
        /// </summary>
        public HDReadCard() {
            Init(); 
        }
        /// <summary>
        /// True only when HD_Authenticate returns 0; any other code gives false, and GetErrMes can
        /// describe that code.
        /// </summary>
        public override bool FindCard() {
            return HD_Authenticate() == 0;
        }

        /// <summary>
        /// Closes the same port number that Init opened.
        /// </summary>
        public override bool Free() {
            return HD_CloseComm(iPort) == 0;
        }

        public override bool Init() {
            return HD_InitComm(iPort) == 0;
        }

        /// <summary>
        /// Returns a filled Info when the chosen native read returns 0 and null otherwise; Finger
        /// picks between the fingerprint read and the plain read.
        /// </summary>
        public override Info Read(bool Finger = false) {
            Info obj = new Info();
            try {
                // Card selection comes before either read, and its return code is not inspected,
                // so success is decided only by the read call that follows.
                HD_ID_SelectIDCard();
                if (Finger) {
                    byte[] lpComInfo = new Byte[1024];
                    StringBuilder BmpData = new StringBuilder(77725);
                    StringBuilder name = new StringBuilder(100);
                    StringBuilder sex = new System.Text.StringBuilder(100);
                    StringBuilder folk = new System.Text.StringBuilder(100);
                    StringBuilder birthday = new System.Text.StringBuilder(100);
                    StringBuilder addr = new System.Text.StringBuilder(400);
                    StringBuilder certNumber = new System.Text.StringBuilder(100);
                    StringBuilder grantDept = new System.Text.StringBuilder(100);
                    StringBuilder cardBeginDate = new System.Text.StringBuilder(100);
                    StringBuilder cardEndDate = new System.Text.StringBuilder(100);

                    if (0 == HD_Read_BaseFPInfo(lpComInfo, BmpData,
                                  name, sex, folk, birthday, addr, certNumber, grantDept, cardBeginDate, cardEndDate)) {
                        // Fields come back padded in fixed buffers, so NULs are trimmed and then
                        // spaces; for example "ABC  \0\0" becomes "ABC".
                        obj.Name = name.ToString().Trim('\0').Trim(' ');
                        try {
                            // This path stores the sex text exactly as the native call returns it,
                            // and "男" is used only if building that string throws.
                            obj.Sex = sex.ToString().Trim('\0').Trim(' ');
                        } catch {
                            obj.Sex = "男";
                        }
                        obj.Folk = folk.ToString().Trim('\0').Trim(' ');
                        obj.BirthDay = birthday.ToString().Trim('\0').Trim(' ');
                        obj.Address = addr.ToString().Trim('\0').Trim(' ');
                        obj.ID = certNumber.ToString().Trim('\0').Trim(' ');
                        obj.Agency = grantDept.ToString().Trim('\0').Trim(' ');
                        // The validity period is the begin text, a hyphen and the end text, so "A"
                        // and "B" give "A-B".
                        obj.Expire = cardBeginDate.ToString().Trim('\0').Trim(' ') + "-" + cardEndDate.ToString().Trim('\0').Trim(' ');
                        // The photo arrives as hex text, so it is turned into bytes first and then
                        // into a Bitmap.
                        obj.Bitmap = Tools.ByteToBitmap(Tools.StrToHexByte(BmpData.ToString()));
                        // The full 1024-byte buffer is stored, whatever length of fingerprint data
                        // the device wrote into it.
                        obj.FingerData = lpComInfo;
                        return obj;
                    } else {
                        // Leaving obj null makes the finally block skip the upload.
                        obj = null;
                        return null;
                    }
                } else {
                    byte[] BmpData = new Byte[77725];
                    byte[] lpComInfo = new Byte[256];
                    if (0 == HD_Read_IDInfo(BmpData, lpComInfo)) {
                        // 256 bytes of UTF-16 give 128 characters, and every field below is a
                        // character slice. Name is 0–14, sex 15, folk 16–17, birth 18–25, address
                        // 26–60, ID 61–78, agency 79–93, and the period runs 94–101 and 102–109,
                        // all within the 128 characters.
                        string info = Encoding.Unicode.GetString(lpComInfo);
                        obj.ID = info.Substring(61, 18).Trim('\0').Trim(' ');
                        obj.Name = info.Substring(0, 15).Trim('\0').Trim(' ');
                        try {
                            // The one-character sex code "1" maps to "男" and any other digit to
                            // "女". A blank or non-digit makes int.Parse throw, and the catch then
                            // falls back to "男".
                            obj.Sex = int.Parse(info.Substring(15, 1).Trim('\0').Trim(' ')) == 1 ? "男" : "女";
                        } catch {
                            obj.Sex = "男";
                        }
                        // The two-character code is mapped through Folk in numeric mode; for
                        // example "02" parses to 2 and gives "蒙古族".
                        obj.Folk = Folk(info.Substring(16, 2).Trim('\0').Trim(' '));
                        obj.BirthDay = info.Substring(18, 8).Trim('\0').Trim(' ');
                        obj.Address = info.Substring(26, 35).Trim('\0').Trim(' ');
                        obj.Agency = info.Substring(79, 15).Trim('\0').Trim(' ');
                        obj.Expire = info.Substring(94, 8).Trim('\0').Trim(' ') + "-" + info.Substring(102, 8).Trim(' ').Trim('\0');
                        // The packed photo from HD_Read_IDInfo is expanded into this fixed-size
                        // buffer before it is turned into a Bitmap.
                        byte[] Bmp = new byte[38862];
                        Unpack(BmpData, Bmp);
                        obj.Bitmap = Tools.ByteToBitmap(Bmp);
                        return obj;
                    } else {
                        obj = null;
                        return null;
                    }
                } 
            } finally {
                // The upload runs on every exit where obj is non-null. If an exception is thrown
                // after obj was created and before a return, the partly filled Info is still
                // uploaded and the exception then continues to the caller.
                try {
                    if (obj != null) {
                        // The Info is serialized to JSON and then to bytes, and the MemoryStream
                        // is disposed once UploadBusinessData returns.
                        using (System.IO.Stream stream = new System.IO.MemoryStream(Tools.ToBytes(Tools.ToJsonString(obj)))) {
                            DataInterface.Instance.UploadBusinessData(1, "text/json", "身份证信息.json", stream);
                        }
                    }
                } catch { 
                }

            }
        }
        /// <summary>
        /// With mode true, a name without the 族 suffix maps to its code string, and any unknown
        /// name gives "1". With mode false, a code string maps to a name, and text that does not
        /// parse is treated as 1. For example, Folk("蒙古", true) gives "2", and Folk("2") gives
        /// "蒙古族". Names from mode false carry 族, so feeding them back gives "1", except "其他" and
        /// "外国血统", which match.
        /// </summary>
        public static string Folk(string type, bool mode = false) {
            if (mode) { 
                int value = 1;
                switch (type) {
                    case "汉":
                        value = 1;
                        break;
                    case "土":
                        value = 30;
                        break;
                    case "蒙古": value = 2; break;
                    case "达斡尔": value = 31; break;
                    case "回": value = 3; break;
                    case "仫佬": value = 32; break;
                    case "藏": value = 4; break;
                    case "羌": value = 33; break;
                    case "维吾尔": value = 5; break;
                    case "布朗": value = 34; break;
                    case "苗": value = 6; break;
                    case "撒拉": value = 35; break;
                    case "彝": value = 7; break;
                    case "毛难": value = 36; break;
                    case "壮": value = 8; break;
                    case "仡佬": value = 37; break;
                    case "布依": value = 9; break;
                    case "锡伯": value = 38; break;
                    case "朝鲜": value = 10; break;
                    case "阿昌": value = 39; break;
                    case "满": value = 11; break;
                    case "普米": value = 40; break;
                    case "侗": value = 12; break;
                    case "塔吉克": value = 41; break;
                    case "瑶": value = 13; break;
                    case "怒": value = 42; break;
                    case "白": value = 14; break;
                    case "乌孜别克": value = 43; break;
                    case "土家": value = 15; break;
                    case "俄罗斯": value = 44; break;
                    case "哈尼": value = 16; break;
                    case "鄂温克": value = 45; break;
                    case "哈萨克": value = 17; break;
                    case "崩龙": value = 46; break;
                    case "傣": value = 18; break;
                    case "保安": value = 47; break;
                    case "黎": value = 19; break;
                    case "裕固": value = 48; break;
                    case "傈僳": value = 20; break;
                    case "京": value = 49; break;
                    case "佤": value = 21; break;
                    case "塔塔尔": value = 50; break;
                    case "畲": value = 22; break;
                    case "独龙": value = 51; break;
                    case "高山": value = 23; break;
                    case "鄂伦春": value = 52; break;
                    case "拉祜": value = 24; break;
                    case "赫哲": value = 53; break;
                    case "水": value = 25; break;
                    case "门巴": value = 54; break;
                    case "东乡": value = 26; break;
                    case "珞巴": value = 55; break;
                    case "纳西": value = 27; break;
                    case "基诺": value = 56; break;
                    case "景颇": value = 28; break;
                    case "其他": value = 57; break;
                    case "柯尔克孜": value = 29; break; 
                    case "外国血统": value = 58; break;
                }
                return value.ToString();
            } else {
                // Codes that parse but are not listed, for example "99", leave this default and
                // return "汉族".
                string msg = "汉族";
                int value;
                try {
                    value = int.Parse(type);
                } catch {
                    value = 1;
                }
                switch (value) {
                    case 1:
                        msg = "汉族";
                        break;
                    case 30:
                        msg = "土族";
                        break;
                    case 2: msg = "蒙古族"; break;
                    case 31: msg = "达斡尔族"; break;
                    case 3: msg = "回族"; break;
                    case 32: msg = "仫佬族"; break;
                    case 4: msg = "藏族"; break;
                    case 33: msg = "羌族"; break;
                    case 5: msg = "维吾尔族"; break;
                    case 34: msg = "布朗族"; break;
                    case 6: msg = "苗族"; break;
                    case 35: msg = "撒拉族"; break;
                    case 7: msg = "彝族"; break;
                    case 36: msg = "毛难族"; break;
                    case 8: msg = "壮族"; break;
                    case 37: msg = "仡佬族"; break;
                    case 9: msg = "布依族"; break;
                    case 38: msg = "锡伯族"; break;
                    case 10: msg = "朝鲜族"; break;
                    case 39: msg = "阿昌族"; break;
                    case 11: msg = "满族"; break;
                    case 40: msg = "普米族"; break;
                    case 12: msg = "侗族"; break;
                    case 41: msg = "塔吉克族"; break;
                    case 13: msg = "瑶族"; break;
                    case 42: msg = "怒族"; break;
                    case 14: msg = "白族"; break;
                    case 43: msg = "乌孜别克族"; break;
                    case 15: msg = "土家族"; break;
                    case 44: msg = "俄罗斯族"; break;
                    case 16: msg = "哈尼族"; break;
                    case 45: msg = "鄂温克族"; break;
                    case 17: msg = "哈萨克族"; break;
                    case 46: msg = "崩龙族"; break;
                    case 18: msg = "傣族"; break;
                    case 47: msg = "保安族"; break;
                    case 19: msg = "黎族"; break;
                    case 48: msg = "裕固族"; break;
                    case 20: msg = "傈僳族"; break;
                    case 49: msg = "京族"; break;
                    case 21: msg = "佤族"; break;
                    case 50: msg = "塔塔尔族"; break;
                    case 22: msg = "畲族"; break;
                    case 51: msg = "独龙族"; break;
                    case 23: msg = "高山族"; break;
                    case 52: msg = "鄂伦春族"; break;
                    case 24: msg = "拉祜族"; break;
                    case 53: msg = "赫哲族"; break;
                    case 25: msg = "水族"; break;
                    case 54: msg = "门巴族"; break;
                    case 26: msg = "东乡族"; break;
                    case 55: msg = "珞巴族"; break;
                    case 27: msg = "纳西族"; break;
                    case 56: msg = "基诺族"; break;
                    case 28: msg = "景颇族"; break;
                    case 57: msg = "其他"; break;
                    case 29: msg = "柯尔克孜族"; break;
                    case 58: msg = "外国血统"; break;
                }
                return msg;
            }
        }
    }
}
