/*
 * A window that renders each page of a chosen PDF to JPEG files. The convert handler validates the
 * input, stores the PDF path, output folder and resolution multiplier in fields, then opens
 * WinProgress modally with ConvertPDF2JPG as its Action. WinProgress runs that method on a worker
 * thread, which reads the fields. ConvertPDF2JPG then closes the dialog through
 * progress.Dispatcher with true or false.
 */
using VelsaTo.Common;
using VelsaTo.Notify;
using MahApps.Metro.Controls;
using Microsoft.Win32;
using O2S.Components.PDFRender4NET;
using System;
using System.Drawing.Imaging;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Threading;
using WinForms = System.Windows.Forms;

namespace VelsaTo.Pages.Tools
{
    /// <summary>
    /// PDFToImage.xaml 的交互逻辑
    /// </summary>
    public partial class PDFToImage : MetroWindow
    {
        string saveDirPath;//保存目录
        string pdfPath;
        int outType;//输出方式
        WinProgress progress;
        public PDFToImage()
        {
            InitializeComponent();
        }

        private void btnSelectPDF_Click(object sender, RoutedEventArgs e)
        {
            OpenFileDialog openFileDialog1 = new OpenFileDialog();

            openFileDialog1.Filter = "PDF文件|*.pdf";
            if (openFileDialog1.ShowDialog() == true)
            {
                tb_PathPDF.Text = openFileDialog1.FileName;
            }
        }

        private void btnPdfToImg_Click(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrEmpty(tb_PathPDF.Text))
            {
                MessageBox.Show("请选择需要转换的PDF文件！");
                return;
            }
            // The fields are the only channel to ConvertPDF2JPG on the worker thread, so they must
            // be set before ShowDialog. With index 0, C:\docs\a.pdf is saved into C:\docs\a.
            pdfPath=tb_PathPDF.Text;
            //保存方式
            //默认在转换pdf相同的文件下生成图片文件夹
            saveDirPath = cb_savePath.SelectedIndex == 0
                ? Path.Combine(Path.GetDirectoryName(tb_PathPDF.Text), Path.GetFileNameWithoutExtension(tb_PathPDF.Text))
                : tb_outPath.Text;

            // This mainly catches a custom folder choice that left tb_outPath empty.
            if (string.IsNullOrEmpty(saveDirPath))
            {
                MessageBox.Show("请选择需要保存的路径！", "提示");
                return;
            }
            //输出方式
            outType = cb_outType.SelectedIndex + 1;

            // outType is the combo index plus 1, so index 0 gives 1, and then 56 as the render
            // argument in GetPageImage.
            DateTime beforDT = System.DateTime.Now;

            Action init = ConvertPDF2JPG;
            // progress is kept in a field because ConvertPDF2JPG must reach this window's
            // Dispatcher from the worker thread.
            progress = new WinProgress { Message = "正在生成图片，请稍等...", Action = init };
            bool? flag = progress.ShowDialog();
            // flag is true only when the conversion succeeded. Failures already showed a warning
            // inside ConvertPDF2JPG.
            if(flag==true) System.Windows.Forms.MessageBox.Show("转换完成！耗费时长：" + (DateTime.Now - beforDT).TotalSeconds + " 秒", "提示");
        }
        public void ConvertPDF2JPG()
        {
            try
            {
                PDFTranImgHelp.ConvertPDF2Image(pdfPath, saveDirPath, Path.GetFileNameWithoutExtension(pdfPath), ImageFormat.Jpeg, outType);           
                // DialogResult must be set on the window's own thread, so it is marshalled through
                // the dialog's Dispatcher.
                progress.Dispatcher.Invoke(() => {
                    progress.DialogResult = true;
                });
            }
            catch (Exception ex)
            {
                // Setting false here makes WinProgress keep this result, because its continuation
                // only writes true when DialogResult has no value yet.
                progress.Dispatcher.Invoke(() => {
                    MessageHelper.instanse.Warning("生成失败", ex.Message);
                    MyLog.Log(ex);
                    progress.DialogResult = false;
                });

            }
        }

        private void cb_savePath_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Index 0 saves next to the PDF, so browsing for a folder is disabled in that case.
            if (cb_savePath.SelectedIndex == 0)
            {
                btnSelectOut.IsEnabled = false;
            }
            else
            {
                btnSelectOut.IsEnabled = true;
            }
        }

        private void btnSelectOut_Click(object sender, RoutedEventArgs e)
        {
            WinForms.FolderBrowserDialog folderBrowserDialog = new WinForms.FolderBrowserDialog();
            if (folderBrowserDialog.ShowDialog() == WinForms.DialogResult.OK)
            {
                tb_outPath.Text = folderBrowserDialog.SelectedPath;
            }
        }

        public class PDFTranImgHelp
        {
            /// <summary>
            /// 将PDF装换为JPG
            /// </summary>
            /// <param name="pdfInputPath">PDF文件路径</param>
            /// <param name="imageOutputPath">图片输出路径</param>
            /// <param name="imageName">图片名称</param>
            /// <param name="imageFormat">图片格式</param>
            /// <param name="definition">图片清晰度，数值越大越清晰</param>
            public static void ConvertPDF2Image(string pdfInputPath, string imageOutputPath, string imageName, ImageFormat imageFormat, int definition)
            {
                //打开PDF文件
                PDFFile pdfFile = PDFFile.Open(pdfInputPath);
                if (!Directory.Exists(imageOutputPath))
                {
                    //在指定目录下创建文件夹
                    Directory.CreateDirectory(imageOutputPath);
                }
                // Pages are numbered from 1 for the file names, while GetPageImage takes a
                // zero-based index.
                int startPageNum = 1;
                int endPageNum = pdfFile.PageCount;

                #region 校正

                if (startPageNum > endPageNum)
                {
                    int tempPageNum = startPageNum;
                    startPageNum = endPageNum;
                    endPageNum = startPageNum;
                }
                #endregion

                #region 循环转换
                //开始循环各页并转换
                for (int i = startPageNum; i <= endPageNum; i++)
                {
                    // The render argument grows with definition. For example, outType 3 gives 56 ×
                    // 3 = 168.
                    System.Drawing.Bitmap pageImage = pdfFile.GetPageImage(i - 1, 56 * definition);

                    // Page 2 of a.pdf becomes a_2.jpg. The extension stays .jpg whatever
                    // imageFormat is passed.
                    pageImage.Save(Path.Combine(imageOutputPath, imageName + "_" + i.ToString() + ".jpg"), imageFormat);
                    // Each page bitmap is released right after saving, so memory does not build up
                    // across pages.
                    pageImage.Dispose();
                }

                pdfFile.Dispose();
                #endregion
            }
        }
    }
}
