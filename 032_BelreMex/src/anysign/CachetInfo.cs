/*
 * Groups one seal's settings: appName, an image string, an isTSS value kept as a string, a signer,
 * a placement rule and a tid. The fields are public and the accessors only read or write them, so
 * nothing is validated or copied.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class CachetInfo
	{
		public string appName;

		public string image;

		public string isTSS;

		/// <summary>
		/// Holds a shared reference, so changes made through the SignerInfo after setSigner also
		/// show here.
		/// </summary>
		public SignerInfo signer;

		public SignRuleInfo signRule;

		public string tid;

		public string getAppName()
		{
			return this.appName;
		}

		public string getImage()
		{
			return this.image;
		}

		public string getIsTSS()
		{
			return this.isTSS;
		}

		public SignerInfo getSigner()
		{
			return this.signer;
		}

		public SignRuleInfo getSignRule()
		{
			return this.signRule;
		}

		public string getTid()
		{
			return this.tid;
		}

		public void setAppName(string appName)
		{
			this.appName = appName;
		}

		public void setImage(string image)
		{
			this.image = image;
		}

		public void setIsTSS(string isTSS)
		{
			this.isTSS = isTSS;
		}

		public void setSigner(SignerInfo signer)
		{
			this.signer = signer;
		}

		public void setSignRule(SignRuleInfo signRule)
		{
			this.signRule = signRule;
		}

		public void setTid(string tid)
		{
			this.tid = tid;
		}
	}
}
