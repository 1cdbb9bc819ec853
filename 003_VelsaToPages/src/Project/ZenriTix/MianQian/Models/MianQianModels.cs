/*
 * Two plain request models for the face-signing interface: one uploads a PDF, and the other writes
 * back the signature result.
 */
namespace VelsaTo.Pages.Project.ZenriTix.MianQian
{
    /// <summary>
    /// 上传 PDF（XX_UploadFile）：材料名、业务号、文件 Base64、上传类型（'0' 原件，'1' 电子签章件）
    /// </summary>
    public class MianQianUploadFileModel
    {
        public string FormName { get; set; }
        public string CustomerID { get; set; }
        public string BpdfBytes { get; set; }
        public string UploadType { get; set; }

        public MianQianUploadFileModel(string formName, string customerID, string bpdfBytes, char uploadType)
        {
            FormName = formName;
            CustomerID = customerID;
            BpdfBytes = bpdfBytes;
            // The one-character type is stored as a string, so '1' becomes "1" for an e-signed
            // copy.
            UploadType = uploadType.ToString();
        }
    }

    /// <summary>
    /// 写入签章结果（XX_WriteQzxx）：面签设备地址、业务号、取回的签章结果
    /// </summary>
    public class MianQianWriteQzxxModel
    {
        public string ip { get; set; }
        public string djbh { get; set; }
        public string qzjgnr { get; set; }

        /// <summary>
        /// Copies the three values as given, with no checks.
        /// </summary>
        public MianQianWriteQzxxModel(string ip, string djbh, string qzjgnr)
        {
            this.ip = ip;
            this.djbh = djbh;
            this.qzjgnr = qzjgnr;
        }
    }
}
