namespace BelreMex
{
    /// <summary>
    /// One file of a multi-file message: the head lists each file's id and size, and the body holds
    /// the files one after another in the same order (see BaseClientTool.multiFileMessagedo).
    /// </summary>
    public class MessageBodyReference
    {
        public string fileUniqueId;
        public int fileSize;
        public byte[] fileBty;

        public string getFileUniqueId() { return fileUniqueId; }
        public void setFileUniqueId(string fileUniqueId) { this.fileUniqueId = fileUniqueId; }
        public int getFileSize() { return fileSize; }
        public void setFileSize(int fileSize) { this.fileSize = fileSize; }
        public byte[] getFileBty() { return fileBty; }
        public void setFileBty(byte[] fileBty) { this.fileBty = fileBty; }
    }
}
