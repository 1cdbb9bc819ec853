/*
 * Pairs encData bytes with an evidenceList of attachment lists keyed by int.
 */
using System.Collections.Generic;
namespace BelreMex.anysign
{
	public class ExternalEncryptPackageInfo
	{
		public byte[] encData;

		/// <summary>
		/// Public, so it can also be assigned without going through setEvidenceList.
		/// </summary>
		public Dictionary<int, List<AttachmentInfo>> evidenceList;

		public ExternalEncryptPackageInfo()
		{
		}

		/// <summary>
		/// Sets only encData; evidenceList stays null until setEvidenceList or a direct write.
		/// </summary>
		public ExternalEncryptPackageInfo(byte[] encData)
		{
			this.encData = encData;
		}

		public byte[] getEncData()
		{
			return this.encData;
		}

		public Dictionary<int, List<AttachmentInfo>> getEvidenceList()
		{
			return this.evidenceList;
		}

		public void setEncData(byte[] encData)
		{
			this.encData = encData;
		}

		public void setEvidenceList(Dictionary<int, List<AttachmentInfo>> evidenceList)
		{
			this.evidenceList = evidenceList;
		}
	}
}
