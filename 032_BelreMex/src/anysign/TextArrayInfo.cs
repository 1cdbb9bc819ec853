/*
 * Keeps four private strings, Content, OrinigalHash, Telephone and TimeStamp, behind pass-through
 * accessors.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class TextArrayInfo
	{
		private string Content;

		/// <summary>
		/// The accessors use the same OrinigalHash spelling, so a rename touches the field and both
		/// methods.
		/// </summary>
		private string OrinigalHash;

		private const long serialVersionUID = -4727807658722237416L;

		private string Telephone;

		/// <summary>
		/// TimeStamp is a plain string; no format or parsing is applied to it here.
		/// </summary>
		private string TimeStamp;

		public string getContent()
		{
			return this.Content;
		}

		public string getOrinigalHash()
		{
			return this.OrinigalHash;
		}

		public string getTelephone()
		{
			return this.Telephone;
		}

		public string getTimeStamp()
		{
			return this.TimeStamp;
		}

		public void setContent(string content)
		{
			this.Content = content;
		}

		public void setOrinigalHash(string orinigalHash)
		{
			this.OrinigalHash = orinigalHash;
		}

		public void setTelephone(string telephone)
		{
			this.Telephone = telephone;
		}

		public void setTimeStamp(string timeStamp)
		{
			this.TimeStamp = timeStamp;
		}
	}
}
