// Stand-in for the vendor's AxMxDrawXLib.AxMxDrawX (ActiveX MxDraw CAD viewer, not in the tree): a plain WinForms
// Control. Drawing a DWG needs the vendor's CAD engine: the control keeps the file it is given and shows its name only.
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace AxMxDrawXLib
{
    public class AxMxDrawX : Control
    {
        private string m_fileName;

        /// <summary>打开图纸：文件不存在时返回 false</summary>
        public bool OpenDwgFile(string fileName)
        {
            if (!File.Exists(fileName)) return false;
            m_fileName = fileName;
            Invalidate();
            return true;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (m_fileName != null)
                TextRenderer.DrawText(e.Graphics, Path.GetFileName(m_fileName) + "（没有 CAD 绘图引擎，图纸未绘制）", Font, new Point(4, 4), ForeColor);
        }
    }
}
