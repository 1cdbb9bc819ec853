using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class TimeTag
	{
		private const long serialVersionUID = 2228304657456887645L;

		/// <summary>
		/// In .NET custom formats "HH" is the 24-hour clock, so no AM/PM marker is needed.
		/// So 14:05 renders as "14时05分".
		/// </summary>
		private string Format = "yyyy年MM月dd日 HH时mm分";

		private string Pos = "2";

		public string getFormat()
		{
			return this.Format;
		}

		public string getPos()
		{
			return this.Pos;
		}

		public void setFormat(string format)
		{
			this.Format = format;
		}

		public void setPos(string pos)
		{
			this.Pos = pos;
		}
	}
}
