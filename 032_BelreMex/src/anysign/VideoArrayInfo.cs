/*
 * Holds BioType, Code, Format and Hash, which is OtherArrayInfo's shape plus a Code string.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class VideoArrayInfo
	{
		/// <summary>
		/// An int that reads 0 until set, while Code and the other strings read null.
		/// </summary>
		private int BioType;

		private string Code;

		private string Format;

		private string Hash;

		public int getBioType()
		{
			return this.BioType;
		}

		public string getCode()
		{
			return this.Code;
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

		public void setCode(string code)
		{
			this.Code = code;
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
