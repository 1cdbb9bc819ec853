/*
 * Collects identity and capture data in private fields: a BioFeature, a list of Image entries, a
 * ClientOS, hash settings, ID values and a Version. The accessors are the only way in or out, and
 * they store and return references without copying or checks.
 */
using System;
using System.Collections.Generic;
namespace BelreMex.anysign
{
	[Serializable]
	public class CertOID
	{
		private BioFeature BioFeature;

		/// <summary>
		/// Stored as given: callers share the same list, and after setBioHash(null), getBioHash
		/// returns null.
		/// </summary>
		private List<Image> BioHash;

		private ClientOS ClientOS;

		/// <summary>
		/// Hashalg and RawHash are plain strings, and nothing here ties RawHash to the named
		/// algorithm.
		/// </summary>
		private string Hashalg;

		private string IDNumber;

		private string IDType;

		private string RawHash;

		private const long serialVersionUID = 2540726279408357749L;

		private string Version;

		public BioFeature getBioFeature()
		{
			return this.BioFeature;
		}

		public List<Image> getBioHash()
		{
			return this.BioHash;
		}

		public ClientOS getClientOS()
		{
			return this.ClientOS;
		}

		public string getHashalg()
		{
			return this.Hashalg;
		}

		public string getIDNumber()
		{
			return this.IDNumber;
		}

		public string getIDType()
		{
			return this.IDType;
		}

		public string getRawHash()
		{
			return this.RawHash;
		}

		public string getVersion()
		{
			return this.Version;
		}

		public void setBioFeature(BioFeature bioFeature)
		{
			this.BioFeature = bioFeature;
		}

		public void setBioHash(List<Image> bioHash)
		{
			this.BioHash = bioHash;
		}

		public void setClientOS(ClientOS clientOS)
		{
			this.ClientOS = clientOS;
		}

		public void setHashalg(string hashalg)
		{
			this.Hashalg = hashalg;
		}

		public void setIDNumber(string iDNumber)
		{
			this.IDNumber = iDNumber;
		}

		public void setIDType(string iDType)
		{
			this.IDType = iDType;
		}

		public void setRawHash(string rawHash)
		{
			this.RawHash = rawHash;
		}

		public void setVersion(string version)
		{
			this.Version = version;
		}
	}
}
