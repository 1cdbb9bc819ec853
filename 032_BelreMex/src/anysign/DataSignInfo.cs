/*
 * Carries encData bytes with extInfo and imageData strings; both constructors only assign fields.
 */
namespace BelreMex.anysign
{
	public class DataSignInfo
	{
		private byte[] encData;

		private string extInfo;

		private string imageData;

		/// <summary>
		/// Leaves all three fields null until the setters run.
		/// </summary>
		public DataSignInfo()
		{
		}

		/// <summary>
		/// Keeps the caller's encData array reference itself, so later writes to that array show
		/// here.
		/// </summary>
		public DataSignInfo(byte[] encData, string extInfo, string imageData)
		{
			this.encData = encData;
			this.extInfo = extInfo;
			this.imageData = imageData;
		}

		public byte[] getEncData()
		{
			return this.encData;
		}

		public string getExtInfo()
		{
			return this.extInfo;
		}

		public string getImageData()
		{
			return this.imageData;
		}

		public void setEncData(byte[] encData)
		{
			this.encData = encData;
		}

		public void setExtInfo(string extInfo)
		{
			this.extInfo = extInfo;
		}

		public void setImageData(string imageData)
		{
			this.imageData = imageData;
		}
	}
}
