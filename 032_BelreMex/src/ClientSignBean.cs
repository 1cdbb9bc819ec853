/*
 * Holds two file paths, a byte array, an id and a status code for one entry of ChannelMessage's
 * client sign list, with plain get/set pairs.
 */
namespace BelreMex
{
    public class ClientSignBean
    {
        /// <summary>
        /// Both path fields start as empty strings, so their getters return "" rather than null
        /// until set.
        /// </summary>
        public string docFilePath = "";

	public string docOutFilePath = "";

	public byte[] pdfBty;
        public const long serialVersionUID = 4623356323705850552L;

	public string signUniqueId;

	public string statusCode;

	public string getDocFilePath() {
		return docFilePath;
	}

	public string getDocOutFilePath() {
		return docOutFilePath;
	}

	public byte[] getPdfBty() {
		return pdfBty;
	}

	public string getSignUniqueId() {
		return signUniqueId;
	}

	public string getStatusCode() {
		return statusCode;
	}


	/// <summary>
	/// Always returns an empty string.
	/// </summary>
	public string getStatusInfo() {
		return "";
	}

	public void setDocFilePath( string docFilePath) {
		this.docFilePath = docFilePath;
	}

	public void setDocOutFilePath( string docOutFilePath) {
		this.docOutFilePath = docOutFilePath;
	}

	public void setPdfBty(byte[] pdfBty) {
		this.pdfBty = pdfBty;
	}

	public void setSignUniqueId( string signUniqueId) {
		this.signUniqueId = signUniqueId;
	}

	public void setStatusCode( string statusCode) {
		this.statusCode = statusCode;
	}
    }
}
