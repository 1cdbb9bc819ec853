/*
 * Holds templateId and extInfo strings, both preset to empty, so the getters return non-null until
 * a setter stores null.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class TemplateRuleInfo
	{
		public const long serialVersionUID = -7643437255711974274L;

		public string extInfo = "";

		public string templateId = "";

		public string getExtInfo()
		{
			return this.extInfo;
		}

		public string getTemplateId()
		{
			return this.templateId;
		}

		public void setExtInfo(string extInfo)
		{
			this.extInfo = extInfo;
		}

		public void setTemplateId(string templateId)
		{
			this.templateId = templateId;
		}
	}
}
