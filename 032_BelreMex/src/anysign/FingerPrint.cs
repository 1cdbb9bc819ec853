/*
 * Holds fingerprint Data and Format strings together with a FingerDevice reference; the accessors
 * pass values through.
 */
using System;
namespace BelreMex.anysign
{
	[Serializable]
	public class FingerPrint
	{
		private string Data;

		/// <summary>
		/// setDevice keeps the object it is given, not a copy.
		/// </summary>
		private FingerDevice Device;

		private string Format;

		public string getData()
		{
			return this.Data;
		}

		public FingerDevice getDevice()
		{
			return this.Device;
		}

		public string getFormat()
		{
			return this.Format;
		}

		public void setData(string data)
		{
			this.Data = data;
		}

		public void setDevice(FingerDevice device)
		{
			this.Device = device;
		}

		public void setFormat(string format)
		{
			this.Format = format;
		}
	}
}
