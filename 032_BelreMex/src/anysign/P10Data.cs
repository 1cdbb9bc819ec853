/*
 * Collects eleven private string fields: Channel, Dn, Hash, Hashalg, IDNumber, IDType,
 * P10SignValue, RawHash, Templname, Value and ValueType. Each has one getter and one setter that
 * pass the reference through unchanged, so an unset field reads null.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class P10Data
	{
		private string Channel;

		private string Dn;

		/// <summary>
		/// Hash and RawHash are independent fields: setting one leaves the other untouched, and
		/// Hashalg is checked against neither.
		/// </summary>
		private string Hash;

		private string Hashalg;

		private string IDNumber;

		private string IDType;

		private string P10SignValue;

		private string RawHash;

		private const long serialVersionUID = -908746562952642663L;

		private string Templname;

		/// <summary>
		/// Value and ValueType are set separately, and nothing here keeps them consistent.
		/// </summary>
		private string Value;

		private string ValueType;

		public string getChannel()
		{
			return this.Channel;
		}

		public string getDn()
		{
			return this.Dn;
		}

		public string getHash()
		{
			return this.Hash;
		}

		public string getHashalg()
		{
			return this.Hashalg;
		}

		public string getIDNumber()
		{
			return this.IDNumber;
		}

		public string getIDType()
		{
			return this.IDType;
		}

		public string getP10SignValue()
		{
			return this.P10SignValue;
		}

		public string getRawHash()
		{
			return this.RawHash;
		}

		public string getTemplname()
		{
			return this.Templname;
		}

		public string getValue()
		{
			return this.Value;
		}

		public string getValueType()
		{
			return this.ValueType;
		}

		public void setChannel(string channel)
		{
			this.Channel = channel;
		}

		public void setDn(string dn)
		{
			this.Dn = dn;
		}

		public void setHash(string hash)
		{
			this.Hash = hash;
		}

		public void setHashalg(string hashalg)
		{
			this.Hashalg = hashalg;
		}

		/// <summary>
		/// The parameter is named number but sets IDNumber; setIDType likewise takes a parameter
		/// named type.
		/// </summary>
		public void setIDNumber(string number)
		{
			this.IDNumber = number;
		}

		public void setIDType(string type)
		{
			this.IDType = type;
		}

		public void setP10SignValue(string signValue)
		{
			this.P10SignValue = signValue;
		}

		public void setRawHash(string rawHash)
		{
			this.RawHash = rawHash;
		}

		public void setTemplname(string templname)
		{
			this.Templname = templname;
		}

		public void setValue(string value)
		{
			this.Value = value;
		}

		public void setValueType(string valueType)
		{
			this.ValueType = valueType;
		}
	}
}
