/*
 * Describes one input to a PDF merge: the document bytes, their DocumentType and a page number,
 * held in public fields with getters and setters.
 */
using System;

namespace BelreMex
{
    /// <summary>
    /// Marks the class for .NET serializers that require this attribute.
    /// </summary>
    [Serializable()] 
    public class PDFMergeInfo
    {
        public byte[] dataSource;
        public DocumentType docType;
        /// <summary>
        /// Defaults to 0 when setPageNo is never called.
        /// </summary>
        public int pageNo;

        public byte[] getDataSource()
        {
            return this.dataSource;
        }

        public DocumentType getDocType()
        {
            return this.docType;
        }

        public int getPageNo()
        {
            return this.pageNo;
        }

        public void setDataSource(byte[] dataSource)
        {
            this.dataSource = dataSource;
        }

        public void setDocType(DocumentType docType)
        {
            this.docType = docType;
        }

        public void setPageNo(int pageNo)
        {
            this.pageNo = pageNo;
        }
    }
}
