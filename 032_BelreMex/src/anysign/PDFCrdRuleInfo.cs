/*
 * Holds three private strings, DocCrdTid, DocFormat and DocStyleTid, behind pass-through
 * accessors.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class PDFCrdRuleInfo
	{
		private string DocCrdTid;

		/// <summary>
		/// Kept as a string rather than a DocumentType, so no enum restricts its value.
		/// </summary>
		private string DocFormat;

		private string DocStyleTid;

		private const long serialVersionUID = 3997490763660634703L;

		public string getDocCrdTid()
		{
			return this.DocCrdTid;
		}

		public string getDocFormat()
		{
			return this.DocFormat;
		}

		public string getDocStyleTid()
		{
			return this.DocStyleTid;
		}

		public void setDocCrdTid(string docCrdTid)
		{
			this.DocCrdTid = docCrdTid;
		}

		public void setDocFormat(string docFormat)
		{
			this.DocFormat = docFormat;
		}

		public void setDocStyleTid(string docStyleTid)
		{
			this.DocStyleTid = docStyleTid;
		}
	}
}
