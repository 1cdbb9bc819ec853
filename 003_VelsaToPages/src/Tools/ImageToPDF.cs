/*
 * Combines the images a user picks into one PDF at a chosen path. listFiles is bound to the list
 * box, and the convert button asks for a save path. It then runs ConvertJPG2PDF as a WinProgress
 * action, which writes the images in list order and reports success or failure through the
 * dialog's DialogResult. savePath carries the chosen path from the button handler into the
 * conversion.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Markup;
using MahApps.Metro.Controls;
using System.Windows.Threading;
using Microsoft.Win32;
using Microsoft.WindowsAPICodePack.Dialogs;
using System.Windows.Media.Animation;
using iTextSharp.text;
using iTextSharp.text.xml.simpleparser;
using iTextSharp.text.pdf;
using VelsaTo.Common.Helpers;
using System.Diagnostics;
using VelsaTo.Common;
namespace VelsaTo.Pages.Tools
{
    /// <summary>
    /// ImageToPDF.xaml 的交互逻辑
    /// </summary>
    public partial class ImageToPDF : MetroWindow
    {
        private WinProgress progress;
        public List<MyFileInfo> listFiles = new List<MyFileInfo>();

        /// <summary>
        /// Set from the save dialog before ConvertJPG2PDF runs; an empty value means the dialog was
        /// cancelled.
        /// </summary>
        public string savePath = "";
        public ImageToPDF()
        {
            InitializeComponent();
        }
        private void btnSelectFile_Click(object sender, RoutedEventArgs e)
        {
            OpenFileDialog openFileDialog = new OpenFileDialog
            {
                Filter = "图片文件|*.jpg;*.bmp;*.png",
                Multiselect = true
            };
            if (openFileDialog.ShowDialog() == true)
            {
                for (int i = 0; i < openFileDialog.FileNames.Length; i++)
                {
                    // Selected files are appended, so re-selecting a file adds a duplicate that is
                    // converted twice.
                    listFiles.Add(new MyFileInfo(new FileInfo(openFileDialog.FileNames[i])));
                }
                // A plain List raises no change events, so ItemsSource is reset to make the list
                // box show the new entries.
                ListBox_FileInfo.ItemsSource = null;
                ListBox_FileInfo.ItemsSource = listFiles;
            }
        }
        private void btnClear_Click(object sender, RoutedEventArgs e)
        {
            ListBox_FileInfo.ItemsSource = null;
            listFiles.Clear();
        }
        private void btnRemoveImg_Click(object sender, RoutedEventArgs e)
        {
            MyFileInfo item = (MyFileInfo)((Button)sender).Tag;
            listFiles.Remove(item);

            ListBox_FileInfo.ItemsSource = null;
            ListBox_FileInfo.ItemsSource = listFiles;
        }
        private void btnImageToPDF_Click(object sender, RoutedEventArgs e)
        {
            if (listFiles.Count == 0)
            {
                System.Windows.Forms.MessageBox.Show("请添加图片后再转换！", "提示");
                return;
            }
            SaveFileDialog d = new SaveFileDialog();
            d.Filter = "PDF|*.pdf";
            // The dialog result is not checked; an empty FileName after a cancel is what stops the
            // conversion below.
            d.ShowDialog();
            savePath = d.FileName;
            if (savePath != "")
            {

                // Timing starts before the dialog opens, so the reported seconds cover the whole
                // conversion plus dialog display.
                DateTime dt = DateTime.Now;
                Action action = ConvertJPG2PDF;
                progress = new WinProgress() { Message = "正在生成PDF文件，请稍等...", Action = action };
                // The completion message appears only on a true result, which is set after the PDF
                // is closed; failures have already been warned about inside ConvertJPG2PDF.
                if (progress.ShowDialog() == true)
                    System.Windows.Forms.MessageBox.Show("转换完成！耗费时长：" + (DateTime.Now - dt).TotalSeconds + " 秒", "提示");
            }
        }
        /// <summary>
        /// 将listFiles转换为pdf文件
        /// </summary>
        private void ConvertJPG2PDF()
        {
            try
            {
                DateTime dt = DateTime.Now;
                String savepath = savePath;
                // A4 pages with zero margins, so images can use the full 595 by 842 point page.
                Document doc = new Document(PageSize.A4, 0, 0, 0, 0);
                using (FileStream fs = new FileStream(savepath, FileMode.Create, FileAccess.Write, FileShare.None))
                {
                    // The writer is attached before Open so that all document content is written
                    // to fs.
                    PdfWriter.GetInstance(doc, fs);
                    doc.Open();
                    string picPath = "";

                    for (int i = 0; i < listFiles.Count; i++)
                    {
                        // Entries with a null FileName are skipped rather than causing a failure.
                        if (listFiles[i].FileName != null)
                        {
                            picPath = listFiles[i].FilePath;
                        }
                        else
                        {
                            picPath = "";
                        }


                        if (picPath != "")
                        {
                            // ReadWrite sharing lets an image that another program holds open
                            // still be read.
                            using (FileStream is1 = new FileStream(picPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                            {
                                iTextSharp.text.Image picture = iTextSharp.text.Image.GetInstance(is1);
                                // Images wider than they are tall are turned 90 degrees to suit
                                // the portrait page.
                                if (picture.Height < picture.Width)
                                {
                                    picture.RotationDegrees = (float)90;
                                }
                                // Scaling compares the image's own Height and Width. For example,
                                // 1000 by 800 is rotated above, is not taller than 842 but is
                                // wider than 595, so ScaleToFit(595, 842) shrinks it inside the
                                // page box and keeps its aspect ratio; smaller images keep their
                                // size.
                                if (picture.Height > PageSize.A4.Height)
                                {
                                    picture.ScaleToFit(PageSize.A4.Width, PageSize.A4.Height);
                                }
                                else if (picture.Width > PageSize.A4.Width)
                                {
                                    picture.ScaleToFit(PageSize.A4.Width, PageSize.A4.Height);
                                }
                                picture.Alignment = Element.ALIGN_MIDDLE;
                                doc.Add(picture);
                            }
                        }

                    }
                    // Close finishes the PDF while the stream is still open, and the using block
                    // then releases the file.
                    doc.Close();
                }

                // DialogResult is set through the dialog's own dispatcher because WPF objects may
                // only be changed on their owning thread.
                progress.Dispatcher.Invoke(new Action(() =>
                {
                    progress.DialogResult = true;
                }));
            }
            catch (Exception ex)
            {
                // Any failure, such as a save path in use or an unreadable image, is reported and
                // closes the dialog with false, so no completion message appears.
                progress.Dispatcher.Invoke(new Action(() =>
                {
                    VelsaTo.Notify.MessageHelper.instanse.Warning("生成失败", ex.Message);
                    MyLog.Log(ex);
                    progress.DialogResult = false;
                }));
            }


        }

        private void btnView_Click(object sender, RoutedEventArgs e)
        {
            MyFileInfo item = (MyFileInfo)((Button)sender).Tag;
            string fileName = item.FilePath;

            Process.Start(fileName);
        }
    }
}
