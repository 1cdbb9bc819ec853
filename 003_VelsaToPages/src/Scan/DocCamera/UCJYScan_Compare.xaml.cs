/*
 * Hosts a document camera control inside a WPF control, connects it on first load, and compares a
 * captured face photo with a server record. Connecting, the living-detection capture loop and
 * uploads all run on worker threads, so UI changes go through the Dispatcher. m_bIsConnected is
 * the shared flag: a connect sets it, and a disconnect clears it to stop the loop. A capture is
 * shown in pictureBox_view; UploadPhoto then reads it back, re-encodes it to JPEG base64, and
 * Compare posts it with the identity properties. On success the camera is disconnected and the
 * hosting tab is closed.
 */
using System;
using System.Threading;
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
using Xceed.Wpf.AvalonDock;

namespace VelsaTo.Pages.Scan.DocCamera
{
	/// <summary>
	/// UCJYScan_Compare.xaml 的交互逻辑
	/// </summary>
	public partial class UCJYScan_Compare : UserControl, IDisposable
	{
		/// <summary>
		/// ActiveX control created with the field and hosted in CameraHost by the constructor;
		/// every camera call goes through it, and Dispose releases it.
		/// </summary>
		private AxDOCCAMERAOCXLib.AxDoccameraOcx m_camera = new AxDOCCAMERAOCXLib.AxDoccameraOcx();
		/// <summary>
		/// Set by a successful connect and cleared by DisConnectCam. The capture button and the
		/// TakeLivingPhoto loop read it across threads, and the loop stops once it is false.
		/// </summary>
		private bool m_bIsConnected = false;
		/// <summary>
		/// Holds 0 or 1 and is changed only through Interlocked, so at most one TakeLivingPhoto
		/// loop runs at a time.
		/// </summary>
		private int m_livingLoopActive = 0;
		private bool isLoad = false;
		/// <summary>
		/// Set by Compare on each failure and read by UploadPhoto to build the failure message.
		/// </summary>
		private string m_strErrorMsg;
		/// <summary>
		/// Key that UploadPhoto passes to the Home tab container to close this control's tab after
		/// a successful compare.
		/// </summary>
		public int WinKey;
		
		/// <summary>
		/// 身份证号
		/// </summary>
		public string ID_NUM
		{
			get;
			set;
		}

		/// <summary>
		/// 申请人编号
		/// </summary>
		public string SQRBH
		{
			get;
			set;
		}

		/// <summary>
		/// Shown next to ID_NUM in the name label on first load.
		/// </summary>
		public string SQRXM
		{
			get;
			set;
		}

		/// <summary>
		/// Sent with every compare request; SetArgs does not set it, so callers assign it directly.
		/// </summary>
		public string DJBH
		{
			get;
			set;
		}

		/// <summary>
		/// 全景号
		/// </summary>
		public string CONNECTIONID
		{
			get;
			set;
		}

		public string Host
		{
			get;
			set;
		}

		/// <summary>
		/// Camera settings read from the "Camera" setting section; they are reloaded on each
		/// Connect click, so changes saved in the settings form apply to the next connection.
		/// </summary>
		private VelsaTo.Camera.Config.CameraConfig_Doccamera config;

		public UCJYScan_Compare()
		{
			try
			{
				InitializeComponent();
				var camera = MySetting.Get<VelsaTo.Camera.Config.CameraConfig_Doccamera>(new VelsaTo.Camera.Config.CameraConfig_Doccamera(), "Camera");
				this.config = camera;
                // The Child check keeps the camera control from being hosted a second time;
                // BeginInit and EndInit bracket the hosting as one initialization.
                if (this.CameraHost.Child == null)
                {
                    this.m_camera.BeginInit();
                    this.CameraHost.Child = (System.Windows.Forms.Control)this.m_camera;
                    this.m_camera.EndInit();
                }
            }
			catch(Exception ex)
			{
				// For a COMException the warning adds a hint to check the driver installation;
				// other errors show only their message.
				if(ex is System.Runtime.InteropServices.COMException)
				{
					MessageHelper.instanse.Warning("异常", "请检查驱动程序是否正确安装！"+ex.Message);
				}
				else
				{
					MessageHelper.instanse.Warning("异常", ex.Message);
				}
			}
		}

		private void UserControl_Loaded(object sender, RoutedEventArgs e)
		{
			// WPF raises Loaded each time the control enters the visual tree, so isLoad limits the
			// label text and the connection to the first load; Dispose resets it.
			if (!isLoad)
			{
				isLoad = true;
				lb_sqrxm.Content += SQRXM + "-" + ID_NUM;
				// Connecting runs on a worker thread to keep the UI responsive. For the
				// face-recognition camera type with living detection enabled, the same thread then
				// stays in the TakeLivingPhoto loop until disconnect.
				Task.Factory.StartNew(() =>
				{
					if(config.CameraType_S == VelsaTo.Camera.捷宇摄像头类型_副.人脸识别)
					{
						if(ConnectCamera2())
						{
							if (config.LivingDetection)
							{
								TakeLivingPhoto();
							}
						}
					}else
					{
						ConnectCamera();
					}
				});
			}
        }
		#region 私有方法
		/// <summary>
		/// Initializes face matching, stops both playbacks, runs bStartPlay4(1), then
		/// bStartPlay6(0) at resolution 2, and sets mode 5. A failure at the first start tears
		/// everything down through DisConnectCam; a failure at the second only returns false.
		/// Buttons are enabled through the Dispatcher because this runs on a worker thread.
		/// </summary>
		private bool ConnectCamera2()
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
				m_camera.vSetResolution(2);
				bb = m_camera.bStartPlay6(0);
				if (!bb)
				{
					ListBox_AddMsg("打开摄像头失败!");
					return false;
				}
				m_camera.bSetMode(5);
				ListBox_AddMsg("打开摄像头成功");
				m_bIsConnected = true;
				this.Dispatcher.BeginInvoke(new Action(() =>
				{
					btnTakePhoto.IsEnabled = true;
					btnUpload.IsEnabled = true;
				}));
				return true;
			}
			catch (Exception ex)
			{
				ListBox_AddMsg("打开摄像头异常：" + ex.Message);
				MyLog.Log("UCJYScan_Compare.ConnectCamera2", ex);
				return false;
			}
		}
		/// <summary>
		/// Starts the plain camera type at resolution index 2, with the size taken from
		/// config.ResultionIndex[1]. Image quality is applied only when SetImgQuality is on, and
		/// the result is both stored in m_bIsConnected and returned.
		/// </summary>
		private bool ConnectCamera()
		{
			try
			{
				m_camera.bStopPlay();
				m_camera.vSetResolutionEx(2, (short)config.ResultionIndex[1]);
				if (m_camera.bStartPlay2(0))
				{
					if(config.SetImgQuality)
						m_camera.vSetImageQuality(config.ImgQualityPercent);
					m_bIsConnected = true;
					ListBox_AddMsg("打开摄像头成功");
					this.Dispatcher.BeginInvoke(new Action(() =>
					{
						btnTakePhoto.IsEnabled = true;
						btnUpload.IsEnabled = true;
					}));
				}
				else
				{
					ListBox_AddMsg("打开摄像头失败,请设置对应的摄像头！");
					m_bIsConnected = false;
				}
				return m_bIsConnected;
			}
			catch (Exception ex)
			{
				ListBox_AddMsg("打开摄像头异常：" + ex.Message);
				MyLog.Log("UCJYScan_Compare.ConnectCamera", ex);
				return false;
			}
		}

		/// <summary>
		/// Clears m_bIsConnected first so a running TakeLivingPhoto loop exits at its next check,
		/// then releases face matching and stops playback. Returns bStopPlay's result, or false if
		/// any call throws; the exception is only logged.
		/// </summary>
		private bool DisConnectCam()
		{
			try
			{
				m_bIsConnected = false;
				
				m_camera.iUnInitFaceMatch(0);
				m_camera.bStopPlay4();
				var flag = m_camera.bStopPlay();
				this.Dispatcher.BeginInvoke(new Action(() =>
				{
					btnTakePhoto.IsEnabled = false;
					btnUpload.IsEnabled = false;
				}));
				return flag;
			}
			catch (Exception ex)
			{
				MyLog.Log(ex);
				return false;
			}
		}

		/// <summary>
		/// 设置参数
		/// </summary>
		/// <param name="id_num"></param>
		/// <param name="host"></param>
		public void SetArgs(string id_num, string host,string sqrbh,string CONNECTIONID)
		{
			// Compare reads these values at each upload and the load label uses ID_NUM, so this
			// must be called before loading; SQRXM and DJBH are set separately.
			this.ID_NUM = id_num;
			this.Host = host;
			this.SQRBH = sqrbh;
			this.CONNECTIONID = CONNECTIONID;
		}

		/// <summary>
		/// 拍照
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				if (!m_bIsConnected)
				{
					listBox_msg.Items.Add("请先连接摄像头再拍照！");
					return;
				}
				// The button stays disabled while a frame is taken, so a second click cannot
				// overlap the capture.
				btnTakePhoto.IsEnabled = false;
				string imgBase64 = string.Empty;
				//捷宇活体检测
				if (config.CameraType_S == VelsaTo.Camera.捷宇摄像头类型_副.人脸识别 && config.LivingDetection)
				{
					// With living detection on, a capture is taken only when the detection call
					// with thresholds 0.5 and 0.4 passes; otherwise the click ends with the button
					// re-enabled.
					if (!m_camera.bLivingBodyDetect(0.5f, 0.4f))
					{
						btnTakePhoto.IsEnabled = true;
						return;
					}
					// Starts the background capture loop unless one is already running.
					Task.Factory.StartNew(() =>
					{
						TakeLivingPhoto();
					});
				}
				
				// The frame arrives as base64 and is decoded into a BitmapImage, with the
				// MemoryStream left open as its stream source.
				imgBase64 = m_camera.sGetBase64();
				BitmapImage bitmapImage = new BitmapImage();
				bitmapImage.BeginInit();
				MemoryStream sm = new MemoryStream(Convert.FromBase64String(imgBase64));
				bitmapImage.StreamSource = sm;
				bitmapImage.EndInit();
				pictureBox_view.Source = bitmapImage;
				btnTakePhoto.IsEnabled = true;
			}
			catch (Exception ex)
			{
				MessageHelper.instanse.Error("拍照异常", ex.Message);
				ListBox_AddMsg("拍照异常：" + ex.Message);
			}
		}

		//活体拍照
		private void TakeLivingPhoto()
		{
			// CompareExchange moves the flag from 0 to 1 and returns the old value, so a second
			// caller sees 1 and leaves at once; the finally block sets it back to 0.
			if (Interlocked.CompareExchange(ref m_livingLoopActive, 1, 0) != 0)
				return;
			try
			{
				ListBox_AddMsg("正在进行活体检测拍照，请正对摄像头");
				this.Dispatcher.BeginInvoke(new Action(() =>
				{
					btnTakePhoto.IsEnabled = false;
					btnUpload.IsEnabled = false;
				}));
				// Polls every 200 ms until DisConnectCam clears m_bIsConnected. Each passing
				// detection grabs and shows a frame, then uploads it. A successful compare
				// disconnects and so ends the loop; a failed one sleeps 5 seconds in UploadPhoto
				// before the next poll.
				while (m_bIsConnected)
				{
					if (m_camera.bLivingBodyDetect(0.5f, 0.4f))
					{
						// Invoke, unlike BeginInvoke, waits for the UI thread, so the new frame is
						// in pictureBox_view before UploadPhoto reads it back.
						this.Dispatcher.Invoke(new Action(() =>
						{
							string imgBase64 = m_camera.sGetBase64();
							BitmapImage bitmapImage = new BitmapImage();
							bitmapImage.BeginInit();
							MemoryStream sm = new MemoryStream(Convert.FromBase64String(imgBase64));
							bitmapImage.StreamSource = sm;
							bitmapImage.EndInit();
							pictureBox_view.Source = bitmapImage;
						}));
						UploadPhoto();
					}
					Thread.Sleep(200);
				}
			}
			catch (Exception ex)
			{
				// An exception ends the loop; only the capture button is re-enabled here, because
				// UploadPhoto re-enables the upload button itself.
				ListBox_AddMsg(ex.Message);
				this.Dispatcher.BeginInvoke(new Action(() =>
				{
					btnTakePhoto.IsEnabled = true;
				}));
			}
			finally
			{
				Interlocked.Exchange(ref m_livingLoopActive, 0);
			}
		}

		/// <summary>
		/// 上传
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnUpload_Click(object sender, RoutedEventArgs e)
		{
			// The upload runs on a worker thread because UploadPhoto blocks on the network call
			// and, after a failure, for 5 more seconds.
			Task.Factory.StartNew(() =>
			{
				UploadPhoto();
				btnUpload.Dispatcher.BeginInvoke(new Action(() =>
				{
					btnUpload.IsEnabled = true;
				}));
			});
		}

		/// <summary>
		/// Callable from any thread: it reads the shown image synchronously through the Dispatcher,
		/// converts it to JPEG base64 and sends it through Compare. A null image, meaning nothing
		/// was captured, only adds a prompt. The upload button is disabled while this runs.
		/// </summary>
		private void UploadPhoto()
		{
			btnUpload.Dispatcher.BeginInvoke(new Action(() =>
			{
				btnUpload.IsEnabled = false;
			}));
			try
			{
				System.Drawing.Bitmap image = null;
				// Invoke waits, so image is either set or still null by the check below.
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
				if (Compare(GetBase64FromImage(image)))
				{
					ListBox_ClearMsg();
					ListBox_AddMsg("对比成功！");
					this.Dispatcher.BeginInvoke(new Action(() =>
					{
						MessageHelper.instanse.Info("提示", "对比成功！");
					}));
					pictureBox_view.Dispatcher.BeginInvoke(new Action(() =>
					{
						DisConnectCam();
						pictureBox_view.Source = null;
						// Requires this control to sit in a DockingManager inside a Grid inside
						// Home; any other parent chain makes the cast throw on the UI thread,
						// outside this method's catch. The main window is minimized and hidden
						// before the tab is closed by WinKey.
						Home home = (Home)((this.Parent as DockingManager).Parent as Grid).Parent;
						var win = System.Windows.Application.Current.MainWindow;
						win.WindowState = WindowState.Minimized;
						win.Hide();
						home.CloseTabByTabCounter(WinKey);
					}));
				}
				else
				{
					ListBox_AddMsg("(5秒后重试)上传对比失败："+ m_strErrorMsg);
					this.Dispatcher.BeginInvoke(new Action(() =>
					{
						MessageHelper.instanse.Error("提示", "(5秒后重试)上传对比失败：" + m_strErrorMsg);
					}));
					// The 5-second sleep blocks the calling thread, which spaces out the retries
					// of the living-detection loop.
					Thread.Sleep(5000);
				}
			}
			catch (Exception ex)
			{
				ListBox_AddMsg("系统错误：" + ex.Message);
			}
			btnUpload.Dispatcher.BeginInvoke(new Action(() =>
			{
				btnUpload.IsEnabled = true;
			}));
		}
		#endregion

		#region Button Event
		/// <summary>
		/// 连接摄像头
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnConnection_Click(object sender, RoutedEventArgs e)
		{
			// Config is re-read here so settings saved from the settings form apply to this
			// connection; connecting then runs synchronously on the UI thread.
			var camera = MySetting.Get<VelsaTo.Camera.Config.CameraConfig_Doccamera>(new VelsaTo.Camera.Config.CameraConfig_Doccamera(), "Camera");
			config = camera;
			if(config.CameraType_S == VelsaTo.Camera.捷宇摄像头类型_副.人脸识别)
			{
				ConnectCamera2();
			}else
			{
				ConnectCamera();
			}
		}

		/// <summary>
		/// 断开摄像头
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnDisconnection_Click(object sender, RoutedEventArgs e)
		{
			// DisConnectCam disables the buttons; the message list and preview are cleared here.
			DisConnectCam();
			listBox_msg.Items.Clear();
			pictureBox_view.Source = null;
		}

		/// <summary>
		/// 设置
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnSetting_Click(object sender, RoutedEventArgs e)
		{
			try
			{
				// The settings form opens without blocking; its values take effect at the next
				// Connect click.
				var d = new FormConfig_DocCamera();
				d.Show();
			}
			catch (Exception ex)
			{
				MyLog.Log("ConnectCamera.btnSetting_Click", ex);
			}
		}
		#endregion

		#region Method
		/// <summary>
		/// Copies the image into a new Bitmap, saves it as JPEG into memory and base64-encodes the
		/// bytes; this string is what Compare's size check measures. Any failure is rethrown as one
		/// generic exception, which UploadPhoto reports as a system error.
		/// </summary>
		public string GetBase64FromImage(System.Drawing.Image imagefile)
		{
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
			// The WPF image is encoded as BMP into memory and read by GDI+. The second Bitmap
			// copies the pixels so the result no longer depends on the stream, which a
			// stream-backed GDI+ Bitmap needs open and the using block disposes.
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
		/// The limit counts base64 characters, not image bytes: a 153,600-character string is
		/// rejected and reported as 150KB, since 153600 / 1024 = 150. Otherwise the image and
		/// identity values are posted to Host plus the compare path. A State of 0 fails with the
		/// server's message, any other State counts as a match, and an exception's message becomes
		/// the error text.
		/// </summary>
		private bool Compare(string imgBase64)
		{
			try
			{
				if (imgBase64.Length > 102400)
				{
					m_strErrorMsg = "限制100KB，请在设置中降低分辨率，当前为" + (imgBase64.Length / 1024) + "KB";
					return false;
				}
				string url = Host + ApiUrl.FaceCompareWithBaidu;
				var response = HttpHelper.PostToApi(url, new
				{
					id_num = ID_NUM,
					image = imgBase64,
					sqrbh = SQRBH,
					CONNECTIONID = CONNECTIONID,
					DJBH = DJBH
				});
				if (response.State == 0)
				{
					m_strErrorMsg = response.Message;
					return false;
				}
				return true;
			}
			catch (Exception e)
			{
				m_strErrorMsg = e.Message;
				return false;
			}
		}

		/// <summary>
		/// BeginInvoke lets worker threads add messages, which appear in the order they were
		/// queued.
		/// </summary>
		private void ListBox_AddMsg(string msg)
		{
			listBox_msg.Dispatcher.BeginInvoke(new Action(() =>
			{
				listBox_msg.Items.Add(msg);
			}));
			
		}

		/// <summary>
		/// Queued on the same dispatcher as ListBox_AddMsg, so a clear followed by an add shows
		/// only the new message.
		/// </summary>
		private void ListBox_ClearMsg()
		{
			listBox_msg.Dispatcher.BeginInvoke(new Action(() =>
			{
				listBox_msg.Items.Clear();
			}));
			
		}
		#endregion
		/// <summary>
		/// Disconnects before releasing the ActiveX control, and resets isLoad.
		/// </summary>
		public void Dispose()
		{
			DisConnectCam();
			m_camera.Dispose();
			isLoad = false;
		}
	}
}
