/*
 * Bundles generatePDFInfo with three placement rule objects (kw, position and template) and a
 * signSuleType string. Nothing here chooses between the rules: the string and the three rule
 * fields sit side by side, and since all of them are public, the setters are optional.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class ChallengeCodePDFInfo
	{
		public GeneratePDFInfo generatePDFInfo;

		public KWRuleInfo kwRuleInfo;

		public PosRuleInfo posRuleInfo;

		public const long serialVersionUID = 8095829628964967601L;

		/// <summary>
		/// A free string; no code here checks it against which of the rule fields are set.
		/// </summary>
		public string signSuleType;

		public TemplateRuleInfo templateRuleInfo;

		public GeneratePDFInfo getGeneratePDFInfo()
		{
			return this.generatePDFInfo;
		}

		public KWRuleInfo getKwRuleInfo()
		{
			return this.kwRuleInfo;
		}

		public PosRuleInfo getPosRuleInfo()
		{
			return this.posRuleInfo;
		}

		public string getSignSuleType()
		{
			return this.signSuleType;
		}

		public TemplateRuleInfo getTemplateRuleInfo()
		{
			return this.templateRuleInfo;
		}

		public void setGeneratePDFInfo(GeneratePDFInfo generatePDFInfo)
		{
			this.generatePDFInfo = generatePDFInfo;
		}

		public void setKwRuleInfo(KWRuleInfo kwRuleInfo)
		{
			this.kwRuleInfo = kwRuleInfo;
		}

		public void setPosRuleInfo(PosRuleInfo posRuleInfo)
		{
			this.posRuleInfo = posRuleInfo;
		}

		public void setSignSuleType(string signSuleType)
		{
			this.signSuleType = signSuleType;
		}

		public void setTemplateRuleInfo(TemplateRuleInfo templateRuleInfo)
		{
			this.templateRuleInfo = templateRuleInfo;
		}
	}
}
