/*
 * Selects a Hunan-issued certificate through the NetONEX COM objects and either returns its
 * decimal serial or signs the given data with PKCS#1. Both HuncaPKCS1 overloads filter and load
 * the certificate collection, take the only match or let the user pick one, and then sign. The
 * single-argument overload can return the serial instead of signing. Results land in the public
 * ca_cert, ca_sign and ca_data fields, which the caller reads after a true return.
 */
using NetONEX;
using System;
using System.Windows.Forms;

namespace VelsaTo.Common.ReadKey
{
    /// <summary>
    /// 湖南CA
    /// </summary>
    public class HuncaEntity
    {
        /// <summary>
        /// Each instance creates its own COM objects, and cx keeps the last chosen certificate
        /// between calls.
        /// </summary>
        private MainX cmainx = new MainXClass (); // 主控制器
        private CertificateCollectionX ccx = new CertificateCollectionXClass() ; //证书集合
        private CertificateX cx = null; //证书
        public String LastError;//最后的异常信息
        public String ca_cert = null; //证书
        public String ca_sign = null; //签名
        public String ca_data = null; //原文

        /// <summary>
        /// 湖南CA
        /// </summary>
        /// <param name="data">运算数据</param>
        /// <returns></returns>
        public bool HuncaPKCS1(string data)
        {
            string resultSign;

            // The filters are set before Load, and its return value is used as the match count.
            ccx.CF_KeyUsage = 32;
            ccx.CF_Issuer_Contains = "湖南";
            ccx.OEM = 2;
            int iCertNumber = ccx.Load();
            if (iCertNumber < 1)
            {
                LastError = "对不起，未能获取到数字证书！";
                return false;
            }
            // One match is taken without asking. With several, the user picks one in a dialog, and
            // cancelling returns false without setting LastError.
            if (iCertNumber == 1)
            {
                cx = ccx.GetAt(0);
            }
            else
            {
                cx = ccx.SelectCertificateDialog();
                if (cx == null)
                {
                    return false;
                }
            }
            // The literal "NUM" switches modes: only ca_data is set, to the decimal serial, and
            // nothing is signed.
            if (data == "NUM")
            {
                ca_data = cx.SerialNumberDec;
                return true;
            }

            // A null signature returns false and leaves the ca_ fields as an earlier call set
            // them.
            resultSign = cx.PKCS1String(data);
            if (resultSign == null)
            {
                return false;
            }
            ca_cert = cx.Content;
            ca_data = data; 
            ca_sign = resultSign;
            return true;
        }
        /// <summary>
        /// 湖南CA
        /// </summary>
        /// <param name="data">运算数据</param>
        /// <param name="userPin">PIN码</param>
        /// <returns></returns>
        public bool HuncaPKCS1(string data, string userPin)
        {
            string result_sign;
            int iRereshPWDCount = 0;
            ccx.CF_KeyUsage = 32;
            ccx.CF_Issuer_Contains = "湖南";
            ccx.OEM = 2;

            // Stops when the control's version is below this threshold, showing a message box
            // instead of setting LastError.
            ulong v = cmainx.Version;
            if (v < 16975874)
            {
                MessageBox.Show("控件版本版本过低，请更新驱动!");
                return false;
            }

            int iCertNumber = ccx.Load();
            if (iCertNumber < 1)
            {
                LastError = "对不起，未能获取到数字证书！";
                return false;
            }
            cx = (iCertNumber == 1) ? ccx.GetAt(0) : ccx.SelectCertificateDialog();
            if (cx == null)
            {
                return false;
            }

            string alg = cx.Algorithm;
            if ((alg == "RSA") && (iRereshPWDCount == -1))
            {
                MessageBox.Show("UKey密码不正确，请输入正确的密码！\n" + "可使用客户端\"验证密码\"功能获取Ukey剩余次数！");
                return false;
            }

            if ((alg != "RSA") && (iRereshPWDCount == -1))
            {
                MessageBox.Show("UKey密码已经被锁死，请联系管理员进行解锁操作");
                return false;
            }
            if ((alg != "RSA") && (iRereshPWDCount > 0))
            {
                MessageBox.Show("UKey密码不正确，请输入正确的密码,还剩" + iRereshPWDCount + "次重试机会!");
                return false;
            }
     
            result_sign = cx.PKCS1String(data);
            if (result_sign == null)
            {
                return false; 
            }
            ca_cert = cx.Content;
            ca_data = data;
            ca_sign = result_sign;
            return true;
        }

        /// <summary>
        /// CA登录 
        /// 保留原始方法名
        /// </summary>
        /// <param name="data">CA登录时生成的SessionId</param>
        /// <returns></returns>
        public bool HuncaLogin(string data)
        {
            // Passing "NUM" here returns the serial instead of a signature.
            return HuncaPKCS1(data);
        }
    }
}
