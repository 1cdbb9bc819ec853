/*
 * Holds the values of one signing exchange: document input and output paths, file size and id, a
 * hash string, client signature data, a sign id, a count, a status code and a storage flag. Each
 * getter and setter reads or writes one public field directly, without validation.
 */
namespace BelreMex
{
    public class ServerDigestMessage
    {
        public string clientSignData;
        /// <summary>
        /// The two paths start as "", while the other strings start as null. An unset path
        /// therefore reads as "", but an unset hash, id or status reads as null.
        /// </summary>
        public string docFilePath = "";
        public string docOutFilePath = "";
        /// <summary>
        /// Stored as an int, so the largest size it can hold is int.MaxValue (2147483647).
        /// </summary>
        public int fileSize;

        public string fileUniqueId;
        /// <summary>
        /// Kept as text. Nothing here computes or checks the hash.
        /// </summary>
        public string hashData;
        /// <summary>
        /// Starts false.
        /// </summary>
        public bool isUserStorage = false;
        public int num;
        public const long serialVersionUID = 8417067909429577576L;
        public string signUniqueId;

        /// <summary>
        /// Kept as a string, and no values are defined or checked here.
        /// </summary>
        public string statusCode;

        public string getClientSignData()
        {
            return clientSignData;
        }

        public string getDocFilePath()
        {
            return docFilePath;
        }

        public string getDocOutFilePath()
        {
            return docOutFilePath;
        }

        public int getFileSize()
        {
            return fileSize;
        }

        public string getFileUniqueId()
        {
            return fileUniqueId;
        }

        public string getHashData()
        {
            return hashData;
        }

        public bool getIsUserStorage()
        {
            return isUserStorage;
        }

        public int getNum()
        {
            return num;
        }

        public string getSignUniqueId()
        {
            return signUniqueId;
        }

        public string getStatusCode()
        {
            return statusCode;
        }

        public void setClientSignData(string clientSignData)
        {
            this.clientSignData = clientSignData;
        }

        public void setDocFilePath(string docFilePath)
        {
            this.docFilePath = docFilePath;
        }

        public void setDocOutFilePath(string docOutFilePath)
        {
            this.docOutFilePath = docOutFilePath;
        }

        public void setFileSize(int fileSize)
        {
            this.fileSize = fileSize;
        }

        public void setFileUniqueId(string fileUniqueId)
        {
            this.fileUniqueId = fileUniqueId;
        }

        public void setHashData(string hashData)
        {
            this.hashData = hashData;
        }

        public void setIsUserStorage(bool isUserStorage)
        {
            this.isUserStorage = isUserStorage;
        }

        public void setNum(int num)
        {
            this.num = num;
        }

        public void setSignUniqueId(string signUniqueId)
        {
            this.signUniqueId = signUniqueId;
        }

        public void setStatusCode(string statusCode)
        {
            this.statusCode = statusCode;
        }
    }
}
