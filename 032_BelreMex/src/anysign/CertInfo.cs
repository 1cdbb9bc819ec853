/*
 * Pairs a Cert string with its CertSN; both are private and reached only through the four
 * accessors, which pass values through unchanged.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class CertInfo
	{
		private string Cert;

		private string CertSN;

		public string getCert()
		{
			return this.Cert;
		}

		public string getCertSN()
		{
			return this.CertSN;
		}

		public void setCert(string cert)
		{
			this.Cert = cert;
		}

		public void setCertSN(string certSN)
		{
			this.CertSN = certSN;
		}
	}
}
