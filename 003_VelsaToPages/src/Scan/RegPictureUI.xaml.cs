/*
 * A dialog that names a person picture. On load it shows the name of the record in DATA, if there
 * is one. On OK it creates a record when none was supplied, copies the text box into picturename
 * and closes with DialogResult true. Callers set DJBH or DATA before ShowDialog and read DATA
 * afterwards.
 */
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using System;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan
{
    /// <summary>
    /// WinPersonPicture.xaml 的交互逻辑
    /// </summary>
    public partial class WinPersonPicture : Window
    {
        public string m_strDJBH = string.Empty;
        private YW_PERSONPICTURES m_YW_PERSONPICTURES = null;
        public WinPersonPicture()
        {
            InitializeComponent();
        }

        public string DJBH { get { return m_strDJBH; } set { m_strDJBH = value; } }
        public YW_PERSONPICTURES DATA { get { return m_YW_PERSONPICTURES; } set { m_YW_PERSONPICTURES = value; } }

        private void Window_Loaded_1(object sender, RoutedEventArgs e)
        {
            if (m_YW_PERSONPICTURES != null)
            {
                txtCLMC.Text = m_YW_PERSONPICTURES.picturename;
            }
        }

        private void btnOK_Click_1(object sender, RoutedEventArgs e)
        {
            if (m_YW_PERSONPICTURES == null)
            {
                m_YW_PERSONPICTURES = new YW_PERSONPICTURES();
                m_YW_PERSONPICTURES.djbh = m_strDJBH;
                // The "N" format gives 32 hex digits with no hyphens, so each newly created record
                // gets its own compact id.
                m_YW_PERSONPICTURES.imgid = Guid.NewGuid().ToString("N");
            }
            m_YW_PERSONPICTURES.picturename = txtCLMC.Text;

            // When the window was opened with ShowDialog, setting DialogResult also closes it, so
            // no Close call is needed here.
            this.DialogResult = true;
        }

        private void btnCancel_Click_1(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
            Close();
        }

    }
}
