/*
 * Groups the inputs for signing a PDF: the output path, a page number and X/Y position for the
 * signature image and for the fingerprint image, and the person's data.
 */
using System.Drawing;

namespace TinyTerminalServiceApi.DataInfo
{
    public class SignaturePdfData
    {
        public string PdfNewPath { set; get; }

        public int SignPageNo { set; get; }

        public int SignX { set; get; }

        public int SignY { set; get; }

        public Image SignPhoto { set; get; }

        public int FingerprintPageNo { set; get; }

        public int FingerprintX { set; get; }

        public int FingerprintY { set; get; }

        public Image FingerprintPhoto { set; get; }

        /// <summary>
        /// Despite its name, this holds a whole IdInfo record, not a string.
        /// </summary>
        public IdInfo UserName { set; get; }

        public Image UserPhoto { set; get; }
    }
}
