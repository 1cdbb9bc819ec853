/*
 * Holds UName, IDType and IDNumber as public strings with pass-through accessors.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class SignerInfo
	{
		/// <summary>
		/// All three start null; writes through the fields and through the setters reach the same
		/// storage.
		/// </summary>
		public string IDNumber;

		public string IDType;

		public string UName;

		public string getIDNumber()
		{
			return this.IDNumber;
		}

		public string getIDType()
		{
			return this.IDType;
		}

		public string getUName()
		{
			return this.UName;
		}

		public void setIDNumber(string iDNumber)
		{
			this.IDNumber = iDNumber;
		}

		public void setIDType(string iDType)
		{
			this.IDType = iDType;
		}

		public void setUName(string uName)
		{
			this.UName = uName;
		}
	}
}
