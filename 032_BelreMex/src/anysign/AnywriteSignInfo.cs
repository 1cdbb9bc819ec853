/*
 * Holds the inputs for one signing job as a mutable bag: pdfData bytes, an input path, a document
 * type, merge and sync settings, attachment tables, a dataSource list and free text. Each getter
 * returns its field and each setter stores the reference it is given, so lists and arrays stay
 * shared with the caller. Most fields are also public, so direct field writes and setters reach
 * the same storage.
 */
using System;
using System.Collections.Generic;
namespace BelreMex.anysign
{
	[Serializable]
	public class AnywriteSignInfo
	{
		/// <summary>
		/// Attachment lists keyed by int, kept apart from attachmentInfos_array; neither setter
		/// updates the other field.
		/// </summary>
		private Dictionary<int, List<AttachmentInfo>> attachmentInfos;

		/// <summary>
		/// Jagged-array form, set only through setAttachmentInfos, whose name differs by one letter
		/// from setAttachmentInfo.
		/// </summary>
		private AttachmentInfo[][] attachmentInfos_array;

		public List<byte[]> dataSource;

		/// <summary>
		/// While unset this holds DocumentType.PDF, because PDF is the enum's zero member.
		/// </summary>
		public DocumentType docType;

		public string extNote;

		public string inputPdfPath;

		public List<PDFMergeInfo> mergeInfo;

		public byte[] pdfData;

		public SyncInfo syncInfo;

		public string woNo;

		public Dictionary<int, List<AttachmentInfo>> getAttachmentInfo()
		{
			return this.attachmentInfos;
		}

		public AttachmentInfo[][] getAttachmentInfos()
		{
			return this.attachmentInfos_array;
		}

		public List<byte[]> getDataSource()
		{
			return this.dataSource;
		}

		public DocumentType getDocType()
		{
			return this.docType;
		}

		public string getExtNote()
		{
			return this.extNote;
		}

		public string getInputPdfPath()
		{
			return this.inputPdfPath;
		}

		public List<PDFMergeInfo> getMergeInfo()
		{
			return this.mergeInfo;
		}

		public byte[] getPdfData()
		{
			return this.pdfData;
		}

		public SyncInfo getSyncInfo()
		{
			return this.syncInfo;
		}

		public string getWoNo()
		{
			return this.woNo;
		}

		public void setAttachmentInfo(Dictionary<int, List<AttachmentInfo>> attachmentInfos)
		{
			this.attachmentInfos = attachmentInfos;
		}

		public void setAttachmentInfos(AttachmentInfo[][] attachmentInfos)
		{
			this.attachmentInfos_array = attachmentInfos;
		}

		public void setDataSource(List<byte[]> dataSource)
		{
			this.dataSource = dataSource;
		}

		public void setDocType(DocumentType docType)
		{
			this.docType = docType;
		}

		public void setExtNote(string extNote)
		{
			this.extNote = extNote;
		}

		public void setInputPdfPath(string inputPdfPath)
		{
			this.inputPdfPath = inputPdfPath;
		}

		public void setMergeInfo(List<PDFMergeInfo> mergeInfo)
		{
			this.mergeInfo = mergeInfo;
		}

		public void setPdfData(byte[] pdfData)
		{
			this.pdfData = pdfData;
		}

		public void setSyncInfo(SyncInfo syncInfo)
		{
			this.syncInfo = syncInfo;
		}

		public void setWoNo(string woNo)
		{
			this.woNo = woNo;
		}
	}
}
