/*
 * Links a ruleType and a tid with two rule objects, a KWInfo and an XYZRuleInfo.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class SignRuleInfo
	{
		/// <summary>
		/// Typed KWInfo, not KWRuleInfo; both rule fields may be set at once, and nothing here
		/// picks one by ruleType.
		/// </summary>
		public KWInfo kwrule;

		public string ruleType;

		public string tid;

		public XYZRuleInfo xyzrule;

		public KWInfo getKWRule()
		{
			return this.kwrule;
		}

		public string getRuleType()
		{
			return this.ruleType;
		}

		public string getTid()
		{
			return this.tid;
		}

		public XYZRuleInfo getXYZRule()
		{
			return this.xyzrule;
		}

		public void setKWRule(KWInfo kWRule)
		{
			this.kwrule = kWRule;
		}

		public void setRuleType(string ruleType)
		{
			this.ruleType = ruleType;
		}

		public void setTid(string tid)
		{
			this.tid = tid;
		}

		public void setXYZRule(XYZRuleInfo xYZRule)
		{
			this.xyzrule = xYZRule;
		}
	}
}
