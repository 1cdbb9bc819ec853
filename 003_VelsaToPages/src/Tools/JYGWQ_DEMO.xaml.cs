/*
 * A test window for a signing device reached through GWQDll. Picking a PDF fills in output paths
 * derived from its name. Two buttons start a signing session on that PDF with a position string
 * and a numeric argument, and receive the outcome through a callback that carries an error code
 * and pointers to Base64 text. Another button calls GWQ_SignName on fixed paths, and the version
 * and serial buttons have no body.
 */
using VelsaTo.Common;
using VelsaTo.Common.SDK.JY;
using MahApps.Metro.Controls;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace VelsaTo.Pages.Tools
{
    /// <summary>
    /// JYGWQ_DEMO.xaml 的交互逻辑
    /// </summary>
    public partial class JYGWQ_DEMO : MetroWindow
    {
		public JYGWQ_DEMO()
        {
            InitializeComponent();
		}


        //选择文件
		private void tb_pdfIn_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // This uses the WinForms dialog, so its result is compared against
            // System.Windows.Forms.DialogResult.OK.
            System.Windows.Forms.OpenFileDialog openFileDialog1 = new System.Windows.Forms.OpenFileDialog();

            openFileDialog1.Filter = "PDF文件|*.pdf";
            if (openFileDialog1.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                tb_pdfIn.Text = openFileDialog1.FileName;
                // For example, picking C:\docs\a.pdf yields C:\docs\a_sign.pdf, a_xml.xml,
                // a_signature.jpg and a_fingerprint.jpg, all in the same folder.
                tb_pdfOut.Text = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(openFileDialog1.FileName), System.IO.Path.GetFileNameWithoutExtension(openFileDialog1.FileName) + "_sign.pdf");
                tb_xmlOut.Text = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(openFileDialog1.FileName), System.IO.Path.GetFileNameWithoutExtension(openFileDialog1.FileName) + "_xml.xml");
                tb_signatureOut.Text = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(openFileDialog1.FileName), System.IO.Path.GetFileNameWithoutExtension(openFileDialog1.FileName) + "_signature.jpg");
                tb_fingerprintOut.Text = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(openFileDialog1.FileName), System.IO.Path.GetFileNameWithoutExtension(openFileDialog1.FileName) + "_fingerprint.jpg");
            }
        }

		private void btnSignWithPoint_click(object sender, System.Windows.RoutedEventArgs e)
        {
            // Only an empty path is rejected. The file itself is not checked before it is handed
            // to the device library.
            if (this.tb_pdfIn.Text == "")
            {
                MessageBox.Show("请选择要签名的PDF文件", "提示");
                return;
            }

            // Each string is copied into unmanaged ANSI memory because the native call takes
            // IntPtr arguments. This variant passes an empty XML path and the position string
            // "2,0,450,500".
            int ret =GWQDll.GWQ_StartSign(System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(this.tb_pdfIn.Text),
                                       System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi( ""),
                                       System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("2,0,450,500"),
                                       System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("test"),
                                       600,
                                       (ErrorCode, SignPdfBase64, SignNameBase64, FingerPrintBase64, MixBase64) => {

                                           // A non-zero callback code is reported and the result
                                           // pointers are never read.
                                           if (ErrorCode != 0)
                                           {
                                               MessageBox.Show("返回代码：" + ErrorCode);
                                               return;
                                           }
                                           // The four pointers are decoded as ANSI strings holding
                                           // the Base64 results of the session.
                                           string pdfbs = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(SignPdfBase64);
                                           string namebs = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(SignNameBase64);
                                           string fingerbs = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(FingerPrintBase64);
                                           string mixbs = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(MixBase64);
                                       });

            // ret is the immediate return of the start call. It is separate from the ErrorCode
            // that the callback later delivers.
            if (ret != 0)
            {
                MessageBox.Show("返回代码：" + ret);
                return;
            }

        }


		private void btnSign_click(object sender, System.Windows.RoutedEventArgs e)
		{
            // Both paths are fixed on drive D, and nothing is validated before the call.
            int ret = GWQDll.GWQ_SignName(System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("d:\\gwq_xml.xml"),
                                       System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("d:\\gwq_sign.jpg"),
                                       (ErrorCode) => {
                                           // The callback shows the code whatever its value,
                                           // including success.
                                           MessageBox.Show("代码：" + ErrorCode);
                                       });
        }

        private void btnSignWithLocation_click(object sender, System.Windows.RoutedEventArgs e)
        {

            if (this.tb_pdfIn.Text == "")
            {
                MessageBox.Show("请选择要签名的PDF文件", "提示");
                return;
            }

            // This matches btnSignWithPoint, except that it passes the tb_xmlOut path and
            // "0,1,450,500" as the position string.
            int ret = GWQDll.GWQ_StartSign(System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(this.tb_pdfIn.Text),
                                       System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(this.tb_xmlOut.Text),
                                       System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("0,1,450,500"),
                                       System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi("test"),
                                       600,
                                       (ErrorCode, SignPdfBase64, SignNameBase64, FingerPrintBase64, MixBase64) => {

                                           if (ErrorCode != 0)
                                           {
                                               MessageBox.Show("返回代码：" + ErrorCode);
                                               return;
                                           }
                                           string pdfbs = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(SignPdfBase64);
                                           string namebs = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(SignNameBase64);
                                           // The fingerprint pointer is not read in this variant.
                                           string mixbs = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(MixBase64);
                                       });

            if (ret != 0)
            {
                MessageBox.Show("返回代码：" + ret);
                return;
            }

 		}

        /// <summary>
        /// Both device-information handlers have empty bodies, so these buttons do nothing.
        /// </summary>
        private void btnGetVersion_click(object sender, System.Windows.RoutedEventArgs e)
        {
        }

        private void btnGetSeria_click(object sender, System.Windows.RoutedEventArgs e)
        {
        }
    }
}
