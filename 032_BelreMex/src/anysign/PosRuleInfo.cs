/*
 * Describes a page box as Left, Right, Bottom and Top strings plus Pageno, each public and preset.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class PosRuleInfo
	{
		public const long serialVersionUID = -2519872302605385809L;

		/// <summary>
		/// The presets span 100 to 200 on both axes on page "1"; parsed as numbers, that is a box
		/// 100 wide and 100 tall.
		/// </summary>
		public string Bottom = "100";

		public string Left = "100";

		public string Pageno = "1";

		public string Right = "200";

		public string Top = "200";

		public string getBottom()
		{
			return this.Bottom;
		}

		public string getLeft()
		{
			return this.Left;
		}

		public string getPageno()
		{
			return this.Pageno;
		}

		public string getRight()
		{
			return this.Right;
		}

		public string getTop()
		{
			return this.Top;
		}

		public void setBottom(string bottom)
		{
			this.Bottom = bottom;
		}

		public void setLeft(string left)
		{
			this.Left = left;
		}

		public void setPageno(string pageno)
		{
			this.Pageno = pageno;
		}

		public void setRight(string right)
		{
			this.Right = right;
		}

		public void setTop(string top)
		{
			this.Top = top;
		}
	}
}
