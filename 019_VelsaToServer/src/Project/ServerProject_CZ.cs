namespace VelsaTo.Server.Project
{
    /// <summary>
    /// The cz_ca_pdfsign route: the BJCA key signs the document's PDF as in Project_XX_BJCA_Sign2, but the PDF comes from
    /// and goes back to the 电子签章助手 APIs (CZ_CASIGN_GetPDF / CZ_CASIGN_SavePDF) by djbh.
    /// </summary>
    public class ServerProject_CZ : ServerProject_XX
    {
        protected override string GetPdfApi => VelsaTo.Common.Helpers.ApiUrl.CZ_CASIGN_GetPDF;
        protected override string SavePdfApi => VelsaTo.Common.Helpers.ApiUrl.CZ_CASIGN_SavePDF;

        public bool Project_CZ_CA_SignPDF(ref string strMsg)
        {
            return Project_XX_BJCA_Sign2(ref strMsg);
        }
    }
}
