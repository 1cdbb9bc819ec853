/*
 * Holds kw placement settings as strings: kw itself, kwoffset, kwpos, x and y offsets, and a page
 * number.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class KWRuleInfo
	{
		public const long serialVersionUID = 7759241268283221773L;

		/// <summary>
		/// Every field has a non-null preset, so a fresh instance returns an empty kw and "0" from
		/// the other five getters.
		/// </summary>
		public string kw = "";

		public string kwoffset = "0";

		public string kwpos = "0";

		public string kwxoffset = "0";

		public string kwyoffset = "0";

		/// <summary>
		/// Defaults to "0", whereas PosRuleInfo's Pageno starts at "1".
		/// </summary>
		public string pageno = "0";

		public string getKW()
		{
			return this.kw;
		}

		public string getKWOffset()
		{
			return this.kwoffset;
		}

		public string getKWPos()
		{
			return this.kwpos;
		}

		public string getKWXOffset()
		{
			return this.kwxoffset;
		}

		public string getKWYOffset()
		{
			return this.kwyoffset;
		}

		public string getPageno()
		{
			return this.pageno;
		}

		public void setKW(string kW)
		{
			this.kw = kW;
		}

		public void setKWOffset(string kWOffset)
		{
			this.kwoffset = kWOffset;
		}

		public void setKWPos(string kWPos)
		{
			this.kwpos = kWPos;
		}

		public void setKWXOffset(string kWXOffset)
		{
			this.kwxoffset = kWXOffset;
		}

		public void setKWYOffset(string kWYOffset)
		{
			this.kwyoffset = kWYOffset;
		}

		public void setPageno(string pageNo)
		{
			this.pageno = pageNo;
		}
	}
}
