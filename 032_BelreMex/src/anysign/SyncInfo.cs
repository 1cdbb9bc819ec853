/*
 * Holds sync settings: a ConfigInfo string, FtpServer and SyncFile references, a ServerType and
 * two flags, all private behind pass-through accessors.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class SyncInfo
	{
		private string ConfigInfo;

		private FtpServer FtpServer;

		/// <summary>
		/// Defaults to ServerType.FTP, the enum's zero member, even when no FtpServer has been set.
		/// </summary>
		private ServerType ServerType;

		private SyncFile SyncFile;

		/// <summary>
		/// Both bool flags start false until setSyncFlag or setTiffFlag runs.
		/// </summary>
		private bool SyncFlag;

		private bool TiffFlag;

		public string getConfigInfo()
		{
			return this.ConfigInfo;
		}

		public FtpServer getFtpServer()
		{
			return this.FtpServer;
		}

		public ServerType getServerType()
		{
			return this.ServerType;
		}

		public SyncFile getSyncFile()
		{
			return this.SyncFile;
		}

		public bool getSyncFlag()
		{
			return this.SyncFlag;
		}

		public bool getTiffFlag()
		{
			return this.TiffFlag;
		}

		public void setConfigInfo(string configInfo)
		{
			this.ConfigInfo = configInfo;
		}

		public void setFtpServer(FtpServer ftpServer)
		{
			this.FtpServer = ftpServer;
		}

		public void setServerType(ServerType serverType)
		{
			this.ServerType = serverType;
		}

		public void setSyncFile(SyncFile syncFile)
		{
			this.SyncFile = syncFile;
		}

		public void setSyncFlag(bool syncFlag)
		{
			this.SyncFlag = syncFlag;
		}

		public void setTiffFlag(bool tiffFlag)
		{
			this.TiffFlag = tiffFlag;
		}
	}
}
