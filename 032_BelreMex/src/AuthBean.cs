/*
 * Holds the five credential and routing strings for a request as public fields, each with a
 * matching get/set pair that reads or writes it directly without checks.
 */
namespace BelreMex
{
    public class AuthBean
    {
        public string authName;// 应用帐号
	
	public string authPwd;// 帐号密码
	
	public string bizSystemCode;// 业务系统编号
	
	public string bizUserCode;// 业务用户编号
	
	public string certSN;// 使用证书序列号
        /// <summary>
        /// A compile-time constant; nothing in this class reads it, and it is not stored per
        /// instance.
        /// </summary>
        public const long serialVersionUID = 5768381505351753438L;

 public string getAuthName()
{
return this.authName;
}

 public string getAuthPwd()
{
return this.authPwd;
}

 public string getBizSystemCode()
{
return this.bizSystemCode;
}

 public string getBizUserCode()
{
return this.bizUserCode;
}

 public string getCertSN()
{
return this.certSN;
}

 public void setAuthName(string authName)
{
this.authName = authName;
}

 public void setAuthPwd(string authPwd)
{
this.authPwd = authPwd;
}

 public void setBizSystemCode(string bizSystemCode)
{
this.bizSystemCode = bizSystemCode;
}

 public void setBizUserCode(string bizUserCode)
{
this.bizUserCode = bizUserCode;
}

 public void setCertSN(string certSN)
{
this.certSN = certSN;
} }
}
