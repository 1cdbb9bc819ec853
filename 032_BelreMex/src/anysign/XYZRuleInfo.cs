/*
 * Describes a page box as left, right, bottom, top and pageno strings plus a unit, all public.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class XYZRuleInfo
	{
		/// <summary>
		/// Unlike PosRuleInfo there are no presets, so unset getters return null.
		/// </summary>
		public string bottom;

		public string left;

		public string pageno;

		public string right;

		public string top;

		/// <summary>
		/// PosRuleInfo has the same box fields with presets but no unit field.
		/// </summary>
		public string unit;

		public string getBottom()
		{
			return this.bottom;
		}

		public string getLeft()
		{
			return this.left;
		}

		public string getPageno()
		{
			return this.pageno;
		}

		public string getRight()
		{
			return this.right;
		}

		public string getTop()
		{
			return this.top;
		}

		public string getUnit()
		{
			return this.unit;
		}

		public void setBottom(string bottom)
		{
			this.bottom = bottom;
		}

		public void setLeft(string left)
		{
			this.left = left;
		}

		public void setPageno(string pageno)
		{
			this.pageno = pageno;
		}

		public void setRight(string right)
		{
			this.right = right;
		}

		public void setTop(string top)
		{
			this.top = top;
		}

		public void setUnit(string unit)
		{
			this.unit = unit;
		}
	}
}
