/*
 * Hosts the same camera control in a WPF control to register a face photo for a user. It connects
 * on first load through the Dispatcher, so the connection runs on the UI thread. The user captures
 * a frame into pictureBox_view, and the upload reads it back, re-encodes it to JPEG base64 and
 * posts it with UserID and the current app user's Id. A successful upload disconnects the camera
 * and clears the preview, while m_bIsConnected, set by ConnectCamera and cleared by DisConnectCam,
 * gates capture.
 */
using System;
using System.Windows.Media.Imaging;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using VelsaTo.Notify;
using System.Threading.Tasks;
using VelsaTo.Camera.Config;
using VelsaTo.Common.Helpers;
using VelsaTo.Common;
using VelsaTo.Common.Models;

namespace VelsaTo.Pages.Scan.DocCamera
{
	/// <summary>
	/// UCJYScan_Face.xaml 的交互逻辑
	/// </summary>
	public partial class UCJYScan_Face : UserControl, IDisposable
	{
		private bool m_bIsConnected = false;
		private AxDOCCAMERAOCXLib.AxDoccameraOcx m_camera = new AxDOCCAMERAOCXLib.AxDoccameraOcx();
		private bool isLoad = false;
		/// <summary>
		/// Filled by Upload on each failure and shown in the failure message.
		/// </summary>
		private string m_strErrorMsg;
		
		/// <summary>
		/// 身份证号或社会信用代码
		/// </summary>
		public string UserID
		{
			get;
			set;
		}

		/// <summary>
		/// Base address that the upload path is appended to.
		/// </summary>
		public string Host
		{
			get;
			set;
		}

		private VelsaTo.Camera.Config.CameraConfig_Doccamera config;

		public UCJYScan_Face()
		{
            try
            {
                InitializeComponent();
                var camera = MySetting.Get<VelsaTo.Camera.Config.CameraConfig_Doccamera>(new VelsaTo.Camera.Config.CameraConfig_Doccamera(), "Camera");
                this.config = camera;
                // The control is hosted unconditionally, with BeginInit and EndInit bracketing the
                // hosting.
                this.m_camera.BeginInit();
                this.CameraHost.Child = (System.Windows.Forms.Control)this.m_camera;
                this.m_camera.EndInit();
            }
            catch (Exception ex)
            {
                if (ex is System.Runtime.InteropServices.COMException)
                {
                    MessageHelper.instanse.Warning("异常", "请检查驱动程序是否正确安装！" + ex.Message);
                }
                else
                {
                    MessageHelper.instanse.Warning("异常", ex.Message);
                }
            }
        }


		private void UserControl_Loaded(object sender, RoutedEventArgs e)
		{
			// isLoad limits the connection to the first Loaded event. BeginInvoke defers it until
			// after this handler returns, still on the UI thread, and the result only shows in the
			// message list.
			if (!isLoad)
			{
				isLoad = true;
				this.Dispatcher.BeginInvoke(new Action(() =>
				{
					if (ConnectCamera())
					{
					}
				}));
			}
        }
		#region 私有方法
		private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				if (!m_bIsConnected)
				{
					listBox_msg.Items.Add("请先连接摄像头再拍照！");
					ListBox_AddMsg("请先连接摄像头再拍照！");
					return;
				}
				// The frame is decoded from base64 into the preview, from which the upload later
				// reads it.
				string imgBase64 = m_camera.sGetBase64();
				BitmapImage bitmapImage = new BitmapImage();
				bitmapImage.BeginInit();
				MemoryStream sm = new MemoryStream(Convert.FromBase64String(imgBase64));
				bitmapImage.StreamSource = sm;
				bitmapImage.EndInit();
				pictureBox_view.Source = bitmapImage;
			}
			catch (Exception ex)
			{
				MessageBox.Show("拍照异常：" + ex.Message);
				ListBox_AddMsg("拍照异常：" + ex.Message);
				MyLog.Log("UCJYScan_Face.btnTakePhoto_Click拍照异常",ex);
			}
		}

		/// <summary>
		/// Disables the button on the UI thread, then runs the conversion and upload on a worker
		/// thread. ContinueWith re-enables the button whatever the outcome, including the early
		/// return when nothing was captured.
		/// </summary>
		private void btnUpload_Click(object sender, RoutedEventArgs e)
		{
			btnUpload.IsEnabled = false;
			Task.Factory.StartNew(() =>
			{
				try
				{
					System.Drawing.Bitmap image = null;
					// Invoke waits for the UI thread, so image is either set or still null when no
					// photo was taken before the check below.
					this.Dispatcher.Invoke(new Action(() =>
					{
						if (pictureBox_view.Source == null)
							return;
						image = BitmapImageToBitmap((BitmapImage)pictureBox_view.Source);
					}));
					if (image == null)
					{
						ListBox_AddMsg("请先拍摄头像再上传！");
						return;
					}
					ListBox_AddMsg("正在上传中...");
					if (Upload(GetBase64FromImage(image)))
					{
						ListBox_ClearMsg();
						ListBox_AddMsg("上传成功！");
						pictureBox_view.Dispatcher.BeginInvoke(new Action(() =>
						{
							DisConnectCam();
							pictureBox_view.Source = null;
						}));
					}
					else
					{
						ListBox_AddMsg("上传对比失败：" + m_strErrorMsg);
					}
				}
				catch (Exception ex)
				{
					ListBox_AddMsg("系统错误：" + ex.Message);
				}
			}).ContinueWith((m) =>
			{
				btnUpload.Dispatcher.BeginInvoke(new Action(() =>
				{
					btnUpload.IsEnabled = true;
				}));
			});

		}
		#endregion

		#region Button Event
		private void btnConnection_Click(object sender, RoutedEventArgs e)
		{
			var camera = MySetting.Get<VelsaTo.Camera.Config.CameraConfig_Doccamera>(new VelsaTo.Camera.Config.CameraConfig_Doccamera(), "Camera");
			config = camera;
			// Config is re-read so settings saved from the settings form apply; the connect result
			// is reported only through the message list.
			if (!ConnectCamera())
			{
				;
			}
			else
			{
			}
		}

		private void btnDisconnection_Click(object sender, RoutedEventArgs e)
		{
			DisConnectCam();
			listBox_msg.Items.Clear();
			pictureBox_view.Source = null;
		}

		private void btnSetting_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				var d = new FormConfig_DocCamera();
				d.Show();
			}
			catch (Exception ex)
			{
				MyLog.Log("UCJYScan_Face.btnSetting_Click", ex);
			}
		}
		#endregion

		#region Method
		/// <summary>
		/// Success needs both a non-zero State and a Result of exactly "success". A State of 0
		/// yields the server Message, any other Result becomes the error text itself, and
		/// exceptions become their message.
		/// </summary>
		private bool Upload(string imgBase64)
		{
			try
			{
				string url = Host + ApiUrl.UploadFace;
				// The current app user's Id is sent alongside UserID, so user info must be loaded
				// before an upload.
				int userId = CurrentUserInfo.instance.AppUser.Id;
				var response = HttpHelper.PostToApi(url, new
				{
					UserID = UserID,
					image = imgBase64,
					userId = userId
				});
				if (response.State == 0)
				{
					m_strErrorMsg = response.Message;
					return false;
				}
				if (response.Result == "success")
					return true;
				else
				{
					m_strErrorMsg = response.Result;
					return false;
				}
			}
			catch (Exception e)
			{
				m_strErrorMsg = e.Message;
				return false;
			}
		}

		/// <summary>
		/// 获取图片Base64
		/// </summary>
		/// <param name="imagefile"></param>
		/// <returns></returns>
		public string GetBase64FromImage(System.Drawing.Image imagefile)
		{
			// Makes a new Bitmap, saves it as JPEG into memory and base64-encodes the bytes;
			// failures become one generic exception, caught by the upload handler.
			string strbaser64 = "";
			try
			{
				System.Drawing.Bitmap bmp = new System.Drawing.Bitmap(imagefile);
				MemoryStream ms = new MemoryStream();
				bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg);
				byte[] arr = new byte[ms.Length];
				ms.Position = 0;
				ms.Read(arr, 0, (int)ms.Length);
				ms.Close();
				strbaser64 = Convert.ToBase64String(arr);
			}
			catch (Exception)
			{
				throw new Exception("Something wrong during convert!");
			}
			return strbaser64;
		}
		/// <summary>
		/// BitmapImage转Bitmap
		/// </summary>
		/// <param name="bitmapImage"></param>
		/// <returns></returns>
		public static System.Drawing.Bitmap BitmapImageToBitmap(BitmapImage bitmapImage)
		{
			// The second Bitmap copies the pixels so it outlives the stream that the using block
			// disposes.
			using (MemoryStream outStream = new MemoryStream())
			{
				BitmapEncoder enc = new BmpBitmapEncoder();
				enc.Frames.Add(BitmapFrame.Create(bitmapImage));
				enc.Save(outStream);
				System.Drawing.Bitmap bitmap = new System.Drawing.Bitmap(outStream);
				return new System.Drawing.Bitmap(bitmap);
			}
		}

		/// <summary>
		/// Runs bStartPlay4(1), then bStartPlay6(0) with the size from config.ResultionIndex[1],
		/// and sets mode 5. A failure at bStartPlay4 tears down through DisConnectCam, while one at
		/// bStartPlay6 only returns false; buttons are not toggled here.
		/// </summary>
		private bool ConnectCamera()
		{
			try
			{
				m_camera.iInitFaceMatch(0);
				bool aa = m_camera.bStopPlay();
				m_camera.bStopPlay4();
				var bb = m_camera.bStartPlay4(1);
				if (!bb)
				{
					ListBox_AddMsg("打开红外摄像头失败!");
					DisConnectCam();
					return false;
				}
				m_camera.vSetResolutionEx(2,(short)config.ResultionIndex[1]);
				bb = m_camera.bStartPlay6(0);
				if(!bb)
				{
					ListBox_AddMsg("打开摄像头失败!");
					return false;
				}
				m_camera.bSetMode(5);
				ListBox_AddMsg("打开摄像头成功");
				m_bIsConnected = true;
				return true;
			}
			catch (Exception ex)
			{
				m_bIsConnected = false;
				ListBox_AddMsg("打开摄像头异常：" + ex.Message);
				MyLog.Log("ConnectCamera异常", ex);
				return false;
			}
		}

		/// <summary>
		/// Has no try/catch, so a failing camera call propagates to the caller, and m_bIsConnected
		/// is cleared only after all three calls return.
		/// </summary>
		private bool DisConnectCam()
		{
			m_camera.bUnInitLivingBody();
			m_camera.bStopPlay4();
			var flag = m_camera.bStopPlay();
			m_bIsConnected = false;
			return flag;
		}

		/// <summary>
		/// Queued through BeginInvoke so the worker-thread upload can report progress.
		/// </summary>
		private void ListBox_AddMsg(string msg)
		{
			listBox_msg.Dispatcher.BeginInvoke(new Action(() =>
			{
				listBox_msg.Items.Add(msg);
			}));
		}

		private void ListBox_ClearMsg()
		{
			listBox_msg.Dispatcher.BeginInvoke(new Action(() =>
			{
				listBox_msg.Items.Clear();
			}));
		}

		#endregion
		/// <summary>
		/// Disconnects before disposing the ActiveX control; if DisConnectCam throws, the control
		/// is not disposed.
		/// </summary>
		public void Dispose()
		{
			DisConnectCam();
			m_camera.Dispose();
		}
	}
}
