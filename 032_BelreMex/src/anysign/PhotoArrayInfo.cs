/*
 * Holds BioType, Format, Hash and a Geoloca reference; the BioType, Format and Hash fields match
 * those of OtherArrayInfo.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class PhotoArrayInfo
	{
		private int BioType;

		private string Format;

		/// <summary>
		/// Null until setGeoloca runs; the stored object is shared with the caller.
		/// </summary>
		private Geoloca Geoloca;

		private string Hash;

		public int getBioType()
		{
			return this.BioType;
		}

		public string getFormat()
		{
			return this.Format;
		}

		public Geoloca getGeoloca()
		{
			return this.Geoloca;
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

		public void setGeoloca(Geoloca geoloca)
		{
			this.Geoloca = geoloca;
		}

		public void setHash(string hash)
		{
			this.Hash = hash;
		}
	}
}
