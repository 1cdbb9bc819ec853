/*
 * Maps a numeric error code from a signing component to a Chinese message and appends the code
 * itself, so every return names the code it was given. Code 0 means success; the other known codes
 * are consecutive values from 16777217 to 16777370, each with its own text; anything else gets a
 * generic unknown-error text.
 */
namespace VelsaTo.Server.Project {
    public class XX_AnySign_Util {
        /// <summary>
        /// ErrorCode is a long, so values outside the int range simply reach the default case; for
        /// example GetErrorMessage(16777266) returns "用户取消签名 错误码：16777266".
        /// </summary>
        public static string GetErrorMessage(long ErrorCode) {
            string errorMessage = "";
            switch (ErrorCode) {
            // Zero is the success code; its text still gets the suffix, giving "成功 错误码：0".
            case 0:
                errorMessage = "成功";
                break;
            // The first block covers missing setup before signing: empty parameters, a guid that
            // could not be made or found, no successful signature yet, and no order number,
            // channel number or PDF data set.
            case 16777217:
                errorMessage = "传入的参数为空值";
                break;
            case 16777218:
                errorMessage = "生成guid出错";
                break;
            case 16777219:
                errorMessage = "找不到guid";
                break;
            case 16777220:
                errorMessage = "暂时还没有成功的签名，guid为空";
                break;
            case 16777221:
                errorMessage = "没有设置工单号";
                break;
            case 16777222:
                errorMessage = "没有设置渠道号";
                break;
            case 16777223:
                errorMessage = "没有设置生成pdf的数据";
                break;
            // Codes for signature data supplied by an external device: a packet with no signature,
            // or with more than one.
            case 16777224:
                errorMessage = "外设签名信息，数据包中没有签名信息。";
                break;
            case 16777225:
                errorMessage = "外设签名信息，数据包中签名信息太多，超过了一张。";
                break;
            // Type and rule checks: a JSON value that is not a string, a signature type other than
            // 0 for PDF or 1 for data, an empty rule, a bad business type, a timeout of zero or
            // less and bad signature coordinates.
            case 16777226:
                errorMessage = "json对象不是string类型";
                break;
            case 16777227:
                errorMessage = "签名类型出错，0为pdf签名，1位数据签名，用户输入了错误的类型";
                break;
            case 16777228:
                errorMessage = "签名规则为空";
                break;
            case 16777229:
                errorMessage = "设置业务类型出错";
                break;
            case 16777230:
                errorMessage = "设置超时时长小于等于0";
                break;
            case 16777231:
                errorMessage = "设置签名坐标错误";
                break;
            // Evidence input checks: empty evidence data, empty hash, empty or unsupported MIME
            // type for the hashed source, and empty evidence type.
            case 16777232:
                errorMessage = "签名证据数据为空";
                break;
            case 16777233:
                errorMessage = "输入的证据哈希为空";
                break;
            case 16777234:
                errorMessage = "输入的证据哈希对应的原文mime类型为空";
                break;
            case 16777235:
                errorMessage = "输入的证据哈希对应的原文mime类型不支持";
                break;
            case 16777236:
                errorMessage = "输入的证据类型为空";
                break;
            // Image checks for handwriting, annotation, fingerprint and photo formats and
            // contents, followed by empty photo, video or audio.
            case 16777237:
                errorMessage = "手写图片格式不对";
                break;
            case 16777238:
                errorMessage = "手写签名图片内容为空";
                break;
            case 16777239:
                errorMessage = "批注图片格式不对";
                break;
            case 16777240:
                errorMessage = "批注图片错误";
                break;
            case 16777241:
                errorMessage = "指纹图片格式错误";
                break;
            case 16777242:
                errorMessage = "指纹图片内容为空";
                break;
            case 16777243:
                errorMessage = "拍照图片格式错误";
                break;
            case 16777244:
                errorMessage = "照片为空";
                break;
            case 16777245:
                errorMessage = "视频为空";
                break;
            case 16777246:
                errorMessage = "音频为空";
                break;
            // Failures while extracting collected material: unpacking handwriting traces and
            // getting the handwriting image, fingerprint image, combined handwriting and
            // fingerprint data, photo, audio and video evidence.
            case 16777247:
                errorMessage = "解压缩手写轨迹时失败";
                break;
            case 16777248:
                errorMessage = "获取手写签名图片失败";
                break;
            case 16777249:
                errorMessage = "获取指纹图片失败";
                break;
            case 16777250:
                errorMessage = "获取手写和指纹相关信息失败";
                break;
            case 16777251:
                errorMessage = "获取照片证据失败";
                break;
            case 16777252:
                errorMessage = "获取音频证据失败";
                break;
            case 16777253:
                errorMessage = "获取视频证据失败";
                break;
            // Empty handwriting trace, then annotation problems: empty content, wrong merge count,
            // empty image, bad coordinates, failure to get the captured image, and no handwriting
            // added.
            case 16777254:
                errorMessage = "手写签名轨迹数据为空";
                break;
            case 16777255:
                errorMessage = "批注内容为空";
                break;
            case 16777256:
                errorMessage = "批注合并数目错误";
                break;
            case 16777257:
                errorMessage = "批注图片为空";
                break;
            case 16777258:
                errorMessage = "设置批注坐标错误";
                break;
            case 16777259:
                errorMessage = "获取采集到的批注图片失败";
                break;
            case 16777260:
                errorMessage = "没有添加手写签名";
                break;
            // Packaging errors: empty encrypted package, wrong data type inside the signature
            // value, empty signature value, empty compressed data and empty internal evidence.
            case 16777261:
                errorMessage = "加密包为空";
                break;
            case 16777262:
                errorMessage = "签名值中的数据类型出错";
                break;
            case 16777263:
                errorMessage = "签名值为空";
                break;
            case 16777264:
                errorMessage = "压缩数据为空";
                break;
            case 16777265:
                errorMessage = "内部证据数据为空";
                break;
            // 16777266 is the user cancelling; the next two codes cover a signing dialog that
            // would not show and a failed read of the encrypted package.
            case 16777266:
                errorMessage = "用户取消签名";
                break;
            case 16777267:
                errorMessage = "显示签名对话框失败";
                break;
            case 16777268:
                errorMessage = "获取加密包数据失败";
                break;
            // File and data input errors: bad path, failed Base64 decoding, failed read, empty
            // content and zero length.
            case 16777269:
                errorMessage = "输入文件路径错误";
                break;
            case 16777270:
                errorMessage = "base64解码失败";
                break;
            case 16777271:
                errorMessage = "读取文件失败";
                break;
            case 16777272:
                errorMessage = "输入的数据内容为空";
                break;
            case 16777273:
                errorMessage = "输入的数据长度为0";
                break;
            // Signer identity: missing name, ID type or ID number, followed by unsupported or
            // missing evidence data.
            case 16777274:
                errorMessage = "没有输入签名人姓名";
                break;
            case 16777275:
                errorMessage = "没有输入签名人的证件类型";
                break;
            case 16777276:
                errorMessage = "没有输入签名人的证件号码";
                break;
            case 16777277:
                errorMessage = "输入的证据MimeType不支持";
                break;
            case 16777278:
                errorMessage = "没有输入证据数据";
                break;
            // 16777279 is a user timeout; then a failed lookup of extended screen coordinates and
            // two channel number rules, at most 20 characters and digits only.
            case 16777279:
                errorMessage = "用户操作超时";
                break;
            case 16777280:
                errorMessage = "获取扩展屏坐标失败";
                break;
            case 16777281:
                errorMessage = "渠道号长度超过限制，最多20个字符";
                break;
            case 16777282:
                errorMessage = "渠道号必须由数字组成";
                break;
            // Environment errors: the signing control window was not created, UTF-8 to ANSI
            // conversion failed, and the encoding or hash algorithm is unsupported.
            case 16777283:
                errorMessage = "签名控件窗口未能创建";
                break;
            case 16777284:
                errorMessage = "UTF-8转换到Ansi失败";
                break;
            case 16777285:
                errorMessage = "不支持的编码类型";
                break;
            case 16777286:
                errorMessage = "不支持的哈希算法";
                break;
            // Signature file input and output: empty name or content, zero length, an invalid or
            // missing path, a write failure and a folder without write permission.
            case 16777287:
                errorMessage = "输入签名文件名为空";
                break;
            case 16777288:
                errorMessage = "输入文件内容为空";
                break;
            case 16777289:
                errorMessage = "输入文件内容长度为0";
                break;
            case 16777290:
                errorMessage = "输入的路径名不合法";
                break;
            case 16777291:
                errorMessage = "输入的路径不存在";
                break;
            case 16777292:
                errorMessage = "写文件出现错误";
                break;
            case 16777293:
                errorMessage = "目录不具有写权限";
                break;
            // Capture hardware and storage: camera open or photo failures, unreachable photo,
            // audio or video folders, a microphone that would not open, and a missing video
            // encoder.
            case 16777294:
                errorMessage = "打开摄像头失败";
                break;
            case 16777295:
                errorMessage = "拍照失败";
                break;
            case 16777296:
                errorMessage = "访问照片存储路径失败";
                break;
            case 16777297:
                errorMessage = "访问音频存储路径失败";
                break;
            case 16777298:
                errorMessage = "访问视频存储路径失败";
                break;
            case 16777299:
                errorMessage = "打开Mic失败，请查看设备是否正常连接";
                break;
            case 16777300:
                errorMessage = "没有安装相应的视屏编码器";
                break;
            // Empty or blank order number, channel number and keyword, then wrong or empty PDF
            // data.
            case 16777301:
                errorMessage = "输入的工单号为空";
                break;
            case 16777302:
                errorMessage = "输入的工单号信息无内容";
                break;
            case 16777303:
                errorMessage = "输入的渠道号为空";
                break;
            case 16777304:
                errorMessage = "输入的渠道号信息无内容";
                break;
            case 16777305:
                errorMessage = "输入的关键字为空";
                break;
            case 16777306:
                errorMessage = "输入的关键字信息无内容";
                break;
            case 16777307:
                errorMessage = "输入了错误的PDF数据类型";
                break;
            case 16777308:
                errorMessage = "输入的PDF数据为空";
                break;
            // Empty pen trace, server application name and unit seal image; a dialog placed beyond
            // the screen or failing to load; a keyword over its length limit.
            case 16777309:
                errorMessage = "签名笔迹轨迹为空";
                break;
            case 16777310:
                errorMessage = "输入的服务器应用名为空";
                break;
            case 16777311:
                errorMessage = "输入的单位签章图片为空";
                break;
            case 16777312:
                errorMessage = "设置的对话框窗口无效，已超出屏幕范围";
                break;
            case 16777313:
                errorMessage = "加载对话框界面出现错误";
                break;
            case 16777314:
                errorMessage = "关键字长度超出限制";
                break;
            // Unwritable photo, recording and video paths, then configuration errors: empty
            // parameter, unsupported item, failed operating system query and failed hash
            // calculation.
            case 16777315:
                errorMessage = "拍照路径不可写";
                break;
            case 16777316:
                errorMessage = "录音路径不可写";
                break;
            case 16777317:
                errorMessage = "录像路径不可写";
                break;
            case 16777318:
                errorMessage = "设置的配置项参数为空";
                break;
            case 16777319:
                errorMessage = "不支持的修改的配置项";
                break;
            case 16777320:
                errorMessage = "获取操作系统信息失败";
                break;
            case 16777321:
                errorMessage = "计算哈希值失败";
                break;
            // Handwriting pad and fingerprint device control: freeing the signing window,
            // connecting, disconnecting, reading device status and setting the window handle.
            case 16777322:
                errorMessage = "释放签名或批注窗口失败";
                break;
            case 16777323:
                errorMessage = "连接手写签名设备失败";
                break;
            case 16777324:
                errorMessage = "断开手写签名设备失败";
                break;
            case 16777325:
                errorMessage = "获取手写签名设备状态失败";
                break;
            case 16777326:
                errorMessage = "获取指纹仪设备状态失败";
                break;
            case 16777327:
                errorMessage = "设置窗口句柄失败";
                break;
            // JSON and certificate steps: empty or unparsable JSON, and failing to get a signature
            // value, apply for a certificate or parse BioFeature.
            case 16777328:
                errorMessage = "数据的json为空";
                break;
            case 16777329:
                errorMessage = "输入的json解析失败";
                break;
            case 16777330:
                errorMessage = "获取签名值失败";
                break;
            case 16777331:
                errorMessage = "申请证书失败";
                break;
            case 16777332:
                errorMessage = "解析BioFeature失败";
                break;
            // Verification inputs: empty signature package or source text, a malformed package, a
            // failed signature check, unreadable certificate data, missing EventCert or TSValue,
            // and an invalid algorithm.
            case 16777333:
                errorMessage = "输入的签名包为空";
                break;
            case 16777334:
                errorMessage = "输入的原文为空";
                break;
            case 16777335:
                errorMessage = "解析输入的签名包数据格式错误";
                break;
            case 16777336:
                errorMessage = "签名值验证失败";
                break;
            case 16777337:
                errorMessage = "获取证书内容数据失败";
                break;
            case 16777338:
                errorMessage = "签名包中EventCert为空";
                break;
            case 16777339:
                errorMessage = "签名包中TSValue为空";
                break;
            case 16777340:
                errorMessage = "输入的签名算法不是有效参数";
                break;
            // Package contents and certificate hash checks: empty fingerprint or handwriting
            // image, empty Biofeatur hash, failed extension read, BIO_HASH comparison and signer
            // lookup.
            case 16777341:
                errorMessage = "获取签名包数据中指纹图片为空";
                break;
            case 16777342:
                errorMessage = "获取签名包手写图片为空";
                break;
            case 16777343:
                errorMessage = "Biofeatur哈希值为空";
                break;
            case 16777344:
                errorMessage = "获取证书扩展项失败";
                break;
            case 16777345:
                errorMessage = "比较证书BIO_HASH失败";
                break;
            case 16777346:
                errorMessage = "获取证书签名人失败";
                break;
            // Wrong ID type, parsed JSON that is not an object, and a file too large to sign or
            // verify.
            case 16777347:
                errorMessage = "证件类型不正确";
                break;
            case 16777348:
                errorMessage = "解析后的json不是json object";
                break;
            case 16777349:
                errorMessage = "输入的文件太大，无法签名或者验证。";
                break;
            // Timestamp handling: empty timestamp signature or source, a formatting failure, a
            // failed timestamp check, a failed certificate validity check that a wrong three-level
            // root setting also causes, and an empty timestamp source.
            case 16777350:
                errorMessage = "输入的时间戳签名值为空";
                break;
            case 16777351:
                errorMessage = "输入的时间戳原文为空";
                break;
            case 16777352:
                errorMessage = "格式化时间戳时间失败";
                break;
            case 16777353:
                errorMessage = "验证时间戳签名失败";
                break;
            case 16777354:
                errorMessage = "验证证书有效性失败（三级根配置不正确也会导致此错误）";
                break;
            case 16777355:
                errorMessage = "获取时间戳原文为空";
                break;
            // Hash parsing and comparison between certificate and handwriting, and the rule that
            // fingerprint or photo must be present.
            case 16777356:
                errorMessage = "解析证书中的哈希值失败";
                break;
            case 16777357:
                errorMessage = "比较证书中的哈希与手写笔迹哈希失败";
                break;
            case 16777358:
                errorMessage = "指纹和照片必须存在一种";
                break;
            // This text ends with a space, so the returned string has two spaces before 错误码; it
            // covers a row count outside 1 to 10 for free-content signing.
            case 16777359:
                errorMessage = "设置任意内容签字时，初始界面显示行数错误，取值范围在1~10之间 ";
                break;
            case 16777360:
                errorMessage = "获取签名包数据中拍照图片为空";
                break;
            // Remaining device and image codes: an already connected pad, scaling or format
            // conversion failure, empty annotation data and a failed certificate ID read.
            case 16777361:
                errorMessage = "手写签名设备已连接，不能重复连接";
                break;
            case 16777362:
                errorMessage = "对图像进行缩放发生错误";
                break;
            case 16777363:
                errorMessage = "对图像进行格式转换发生错误";
                break;
            case 16777364:
                errorMessage = "获取签名包数据中批注数据为空";
                break;
            case 16777365:
                errorMessage = "获取证书ID失败";
                break;
            // Last known codes: wrong evidence hash, bad external trace format, unsupported
            // external evidence type, bad image size and an index with no matching signature
            // value.
            case 16777366:
                errorMessage = "本次签名证据hash信息不正确";
                break;
            case 16777367:
                errorMessage = "外设手写轨迹格式错误";
                break;
            case 16777368:
                errorMessage = "不支持的外设证据类型";
                break;
            case 16777369:
                errorMessage = "签名图片宽高设置错误";
                break;
            case 16777370:
                errorMessage = "输入的索引号错误，签名包中找不到对应的签名值";
                break;
            // Any unlisted code, negatives included, gives the generic text; 5 returns "未知错误：
            // 错误码：5".
            default:
                errorMessage = "未知错误：";
                break;
            }
            // The code is appended after a space and the 错误码： label in every case, known or not.
            return errorMessage + " 错误码：" + ErrorCode;
        }
    }
}
