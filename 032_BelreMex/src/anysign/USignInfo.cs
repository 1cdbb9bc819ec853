/*
 * Gathers one signature's inputs: a signer and a rule, the image as a string and as bytes with its
 * format and size, Points, a TimeTag, signing settings and an evidence list. Every field is public
 * and each getter or setter touches exactly one field, so both routes share storage and nothing is
 * validated or copied.
 */
using System;
using System.Collections.Generic;
namespace BelreMex.anysign
{
	[Serializable]
	public class USignInfo
	{
		public string Cid;

		/// <summary>
		/// A flat list of AttachmentInfo, whereas AnywriteSignInfo keys such lists by int;
		/// setEvidenceList stores the list itself.
		/// </summary>
		public List<AttachmentInfo> evidenceList;

		/// <summary>
		/// Image and imageBty are separate fields; setting one neither fills nor clears the other.
		/// </summary>
		public string Image;

		public byte[] imageBty;

		public string ImageFMT;

		public ImageSize ImageSize;

		/// <summary>
		/// A string, not a bool, as in CachetInfo.
		/// </summary>
		public string IsTSS;

		public PlainData Points;

		public string signAlg;

		public SignerInfo Signer;

		public SignRuleInfo SignRule;

		public string SignType;

		/// <summary>
		/// Null until set; a TimeTag made with new starts with Pos "2" and a 24-hour date-time
		/// Format.
		/// </summary>
		public TimeTag TimeTag;

		public string getCid()
		{
			return this.Cid;
		}

		public List<AttachmentInfo> getEvidenceList()
		{
			return this.evidenceList;
		}

		public string getImage()
		{
			return this.Image;
		}

		public byte[] getImageBty()
		{
			return this.imageBty;
		}

		public string getImageFMT()
		{
			return this.ImageFMT;
		}

		public ImageSize getImageSize()
		{
			return this.ImageSize;
		}

		public string getIsTSS()
		{
			return this.IsTSS;
		}

		public PlainData getPoints()
		{
			return this.Points;
		}

		public string getSignAlg()
		{
			return this.signAlg;
		}

		public SignerInfo getSigner()
		{
			return this.Signer;
		}

		public SignRuleInfo getSignRule()
		{
			return this.SignRule;
		}

		public string getSignType()
		{
			return this.SignType;
		}

		public TimeTag getTimeTag()
		{
			return this.TimeTag;
		}

		public void setCid(string cid)
		{
			this.Cid = cid;
		}

		public void setEvidenceList(List<AttachmentInfo> evidenceList)
		{
			this.evidenceList = evidenceList;
		}

		public void setImage(string image)
		{
			this.Image = image;
		}

		public void setImageBty(byte[] imageBty)
		{
			this.imageBty = imageBty;
		}

		public void setImageFMT(string imageFMT)
		{
			this.ImageFMT = imageFMT;
		}

		public void setImageSize(ImageSize imageSize)
		{
			this.ImageSize = imageSize;
		}

		public void setIsTSS(string isTSS)
		{
			this.IsTSS = isTSS;
		}

		public void setPoints(PlainData points)
		{
			this.Points = points;
		}

		public void setSignAlg(string signAlg)
		{
			this.signAlg = signAlg;
		}

		public void setSigner(SignerInfo signer)
		{
			this.Signer = signer;
		}

		public void setSignRule(SignRuleInfo signRule)
		{
			this.SignRule = signRule;
		}

		public void setSignType(string signType)
		{
			this.SignType = signType;
		}

		public void setTimeTag(TimeTag timeTag)
		{
			this.TimeTag = timeTag;
		}
	}
}
