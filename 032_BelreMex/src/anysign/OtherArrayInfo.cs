/*
 * Holds an int BioType with Format and Hash strings; the accessors pass values through.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class OtherArrayInfo
	{
		/// <summary>
		/// An int field, so it reads 0 until setBioType runs.
		/// </summary>
		private int BioType;

		private string Format;

		private string Hash;

		public int getBioType()
		{
			return this.BioType;
		}

		public string getFormat()
		{
			return this.Format;
		}

		public string getHash()
		{
			return this.Hash;
		}

		public void setBioType(int bioType)
		{
			this.BioType = bioType;
		}

		public void setFormat(string format)
		{
			this.Format = format;
		}

		public void setHash(string hash)
		{
			this.Hash = hash;
		}
	}
}
