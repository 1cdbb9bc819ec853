/*
 * Wraps the AxHWPenSign ActiveX signature-pad control. The constructor keeps a window handle and
 * creates the control docked to fill its parent, and AddTo places it inside a caller's control.
 * Init starts the device and, only on success, sets colour, frame, the Image\hwsign.png path under
 * the current directory and the window handle. IsConfirm, IsOK and Bitmap then query the control,
 * and Free shuts it down, including from the finalizer.
 */
using System; 
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
namespace ImmovablePropertyExhibitionLib {
    public class HWPenSign {
        /// <summary>
        /// 签字完成
        /// </summary>
        public const int HW_SIGN_COMPELETE = 0x00007FFE;
        /// <summary>
        /// 等待签字
        /// </summary>
        public const int HW_SIGN_CLEAR = 0x00007FFD;

        private AxHWPenSignLib.AxHWPenSign axHWPenSign;
        private IntPtr handle = IntPtr.Zero;

        public HWPenSign(IntPtr handle) {
            this.handle = handle;
            axHWPenSign = new AxHWPenSignLib.AxHWPenSign() {
                Dock = DockStyle.Fill
            };
        }
        /// <summary>
        /// Calls Free when the object is collected; Free swallows any error from HWFinalize and
        /// clears IsOpen either way.
        /// </summary>
        ~HWPenSign() {
            Free();
        }
        public void AddTo(Control control) {
            control.Controls.Add(axHWPenSign);
        }
        public bool IsOpen { get; private set; }
        /// <summary>
        /// IsOpen becomes true only when HWInitialize returns 0, and the control is configured only
        /// in that case.
        /// </summary>
        public bool Init() {
            int err = axHWPenSign.HWInitialize();
            IsOpen = (err == 0);
            if (IsOpen) {
                axHWPenSign.HWSetBkColor(0xE0E0E0);
                axHWPenSign.HWSetCtlFrame(2, 0);
                axHWPenSign.HWSetFilePath(Directory.GetCurrentDirectory() + "\\Image\\hwsign.png");
                // The handle is placed in unmanaged memory as a one-element long array, and the
                // control receives a pointer to that memory.
                long[] handles = new long[1];
                handles[0] = handle.ToInt32();
                IntPtr handlesIntptr = Marshal.AllocHGlobal(sizeof(long) * handles.Length);
                Marshal.Copy(handles, 0, handlesIntptr, handles.Length);
                axHWPenSign.HWSetExtWndHandleCSharp(handlesIntptr);
            }
            return IsOpen;
        }
        public void Free() {
            try {
                axHWPenSign.HWFinalize();
            } catch {
            }
            IsOpen = false;
        }
        public void Clear() {
            axHWPenSign.HWClearPenSign();
        }
        /// <summary>
        ///  判断用户是否签字确认
        /// </summary>
        public bool IsConfirm() {
            int err = axHWPenSign.HWIsConfirm();
            return err == 0;
        }
        /// <summary>
        ///  判断用户是否签字确认
        /// </summary>
        public bool IsOK() {
            int err = axHWPenSign.HWIsConfirm();
            return (err == 0 || err == -5);
        }
        /// <summary>
        /// 图片
        /// </summary>
        public Bitmap Bitmap {
            // Passes 2 to HWGetBase64Stream and decodes the text with Tools.Base64ToBitmap;
            // returns null when the control returns null.
            get {
                string base64 = axHWPenSign.HWGetBase64Stream(2);
                if (base64 != null) {
                    return Tools.Base64ToBitmap(base64);
                }
                return null;
            }
        }
    }
}
