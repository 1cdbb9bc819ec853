/*
 * Describes a capture device with four private strings; the accessors pass values through
 * unchanged.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class FingerDevice
	{
		/// <summary>
		/// The getter and setter use the same DeiviceID spelling, so renaming means changing all
		/// three.
		/// </summary>
		private string DeiviceID;

		private string DeviceName;

		private string DriverVer;

		/// <summary>
		/// SampleRate is a string, so any parsing to a number has to happen in callers.
		/// </summary>
		private string SampleRate;

		public string getDeiviceID()
		{
			return this.DeiviceID;
		}

		public string getDeviceName()
		{
			return this.DeviceName;
		}

		public string getDriverVer()
		{
			return this.DriverVer;
		}

		public string getSampleRate()
		{
			return this.SampleRate;
		}

		public void setDeiviceID(string deiviceID)
		{
			this.DeiviceID = deiviceID;
		}

		public void setDeviceName(string deviceName)
		{
			this.DeviceName = deviceName;
		}

		public void setDriverVer(string driverVer)
		{
			this.DriverVer = driverVer;
		}

		public void setSampleRate(string sampleRate)
		{
			this.SampleRate = sampleRate;
		}
	}
}
