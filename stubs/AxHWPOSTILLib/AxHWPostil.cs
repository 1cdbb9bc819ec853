// Stand-in for the vendor's AxHWPOSTILLib.AxHWPostil (ActiveX HWPostil PDF viewer and electronic-seal control, not in the tree):
// a plain WinForms Control that holds the PDF it loads and saves it again. Seals need the vendor's renderer and the
// user's USB seal key: Login always fails with -140 (key not authorised), so no seal is ever placed.
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace AxHWPOSTILLib
{
    public class AxHWPostil : Control
    {
        private byte[] m_document;
        private string m_fileName;

        /// <summary>当前操作（1 浏览，2568 盖章）</summary>
        public int CurrAction { get; set; } = 1;

        /// <summary>打开文件：1 成功，0 失败</summary>
        public int LoadFile(string fileName)
        {
            try
            {
                m_document = File.ReadAllBytes(fileName);
                m_fileName = fileName;
                Invalidate();
                return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        /// <summary>登录印章（USB Key）：0 成功；这里没有印章设备，-140 未授权</summary>
        public int Login(string user, int type, int flag, string password, string ext)
        {
            return -140;
        }

        /// <summary>把当前文档另存为 fileName：1 成功，0 失败</summary>
        public int SaveTo(string fileName, string fileType, int flag)
        {
            if (m_document == null) return 0;
            try
            {
                string dir = Path.GetDirectoryName(fileName);
                if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
                File.WriteAllBytes(fileName, m_document);
                return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (m_fileName != null)
                TextRenderer.DrawText(e.Graphics, Path.GetFileName(m_fileName), Font, new Point(4, 4), ForeColor);
        }
    }
}
