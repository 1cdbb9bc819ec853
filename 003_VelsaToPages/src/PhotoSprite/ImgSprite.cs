/*
 * Wraps a BeldaFen.UCAxImage editor in a WinForms control that fills its tab. New builds a fresh
 * editor, routes its save callback to AfterImageSaved along with the material ID remembered by the
 * latest OpenPic, and adds a delete button that calls ImageDelete. Clear removes and disposes the
 * editor. OpenPic creates the editor on demand, so callers need not call New first.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using BeldaFen;

namespace PhotoSprite
{
    /// <summary>
    /// 图片编辑标签页：由 BeldaFen.UCAxImage 编辑，保存时连同打开图片时所属的材料(CLID)通知页面，工具栏“删除”交给页面删除当前图片。
    /// </summary>
    public class ImgSprite : UserControl
    {
        /// <summary>
        /// The handler's bool becomes the return value of the editor's save callback.
        /// </summary>
        public delegate bool ImageSavedHandler(string strFileName, string preCLID);
        public delegate bool ImageDeleteHandler();

        public ImageSavedHandler AfterImageSaved = null;
        public ImageDeleteHandler ImageDelete = null;

        public string DJBH { get; set; }
        public string Type { get; set; }

        private UCAxImage m_editor = null;
        private string m_strCLID = string.Empty;

        /// <summary>
        /// 换一个空白的编辑器
        /// </summary>
        public void New()
        {
            Clear();
            m_editor = new UCAxImage { Dock = DockStyle.Fill };
            // m_strCLID is read when a save happens, not when New runs, so a save reports the
            // material of the most recent OpenPic. With no subscriber the callback returns true.
            m_editor.AfterImageSaved = strFileName => AfterImageSaved == null || AfterImageSaved(strFileName, m_strCLID);
            // Searches the editor's child controls recursively for a ToolStrip named toolStrip1.
            // If there is none, the delete button is not added.
            ToolStrip bar = m_editor.Controls.Find("toolStrip1", true).OfType<ToolStrip>().FirstOrDefault();
            bar?.Items.Add(new ToolStripButton("删除", null, (s, e) => ImageDelete?.Invoke()));
            Controls.Add(m_editor);
        }

        /// <summary>
        /// 打开材料 strCLID 的图片
        /// </summary>
        public bool OpenPic(string strFileName, string strCLID)
        {
            if (m_editor == null) New();
            m_strCLID = strCLID;
            return m_editor.OpenPic(strFileName);
        }

        /// <summary>
        /// 关闭编辑器，释放其图片与缓存文件
        /// </summary>
        public void Clear()
        {
            if (m_editor == null) return;
            Controls.Remove(m_editor);
            m_editor.Dispose();
            m_editor = null;
            // Resetting the ID means a new editor reports an empty material until OpenPic sets
            // one.
            m_strCLID = string.Empty;
        }
    }
}
