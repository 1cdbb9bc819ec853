/*
 * Wraps an ActiveX control as a Windows Forms control. The host creates the underlying COM object,
 * AttachInterfaces stores its typed interface in ocx, and CreateSink connects an event sink so
 * that three control events reach .NET subscribers through the Raise methods. Each public method
 * checks that ocx is set and throws InvalidActiveXStateException if it is not; otherwise it
 * forwards its arguments unchanged and returns the control's result. The wrapper keeps no state of
 * its own beyond ocx, the sink and its connection cookie, so any start/page/end or init/uninit
 * order is left entirely to the control. BackColor is the one member that still works while ocx is
 * null.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace AxDOCCAMERAOCXLib
{


    /// <summary>
    /// DesignTimeVisible lets the control appear in designer toolboxes. Clsid names the COM class
    /// for designers and carries the same identifier the constructor passes to AxHost, so changing
    /// one without the other makes them disagree. DefaultEvent makes ShowLiveActionTipMessage the
    /// event a designer double-click wires up.
    /// </summary>
    [DesignTimeVisible(true)]
    [AxHost.Clsid("{ad1e319a-17c9-4c4e-9a58-cb19037118dd}")]
    [DefaultEvent("ShowLiveActionTipMessage")]
    public class AxDoccameraOcx : AxHost
    {
        /// <summary>
        /// Typed interface of the live ActiveX object. It stays null until AttachInterfaces
        /// succeeds, and every wrapper method tests it first, so while it is null every method call
        /// throws InvalidActiveXStateException.
        /// </summary>
        private DOCCAMERAOCXLib._DDoccameraOcx ocx = null;
        /// <summary>
        /// Sink object that receives the control's events. CreateSink creates it with a reference
        /// to this wrapper, and holding it in a field keeps it referenced for as long as the
        /// connection exists.
        /// </summary>
        private AxDoccameraOcxEventMulticaster eventMulticaster = null;
        /// <summary>
        /// Connection made when the sink is hooked to the control's event interface. DetachSink
        /// disconnects through it, and it stays null if CreateSink failed before assigning it.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// Passes the class identifier to AxHost, which creates the ActiveX object from it later in
        /// the host lifecycle, not during this constructor; ocx is therefore still null when
        /// construction finishes.
        /// </summary>
        public AxDoccameraOcx()
            : base("ad1e319a-17c9-4c4e-9a58-cb19037118dd")
        {
            // Registers AboutBox as the handler for the host's About command. AboutBox throws when
            // ocx is null, so the command only works once the control is attached.
            SetAboutBoxDelegate(new AxHost.AboutBoxDelegate(this.AboutBox));
        }

        /// <summary>
        /// DispId gives the property a fixed dispatch id, and the UInt32 alias marks its COM type
        /// as an unsigned color value. Hidden keeps the designer from writing the property into
        /// designer code, while Browsable still shows it in the property grid.
        /// </summary>
        [DispId(-501)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(true)]
        [ComAliasName("System.UInt32")]
        public override System.Drawing.Color BackColor
        {
            get
            {
                // The control is read only when it exists and AxHost reports its properties valid;
                // otherwise the base control's stored color is returned, so reading before attach
                // never throws. For example, setting Red before attach and then reading returns
                // Red from the base.
                if ((this.ocx != null) && base.PropsValid())
                {
                    // The control holds an OLE color value; AxHost's static helper converts it
                    // into a System.Drawing.Color for the caller.
                    return System.Windows.Forms.AxHost.GetColorFromOleColor(this.ocx.BackColor);
                }
                else
                {
                    return base.BackColor;
                }
            }
            set
            {
                // The base value is set first and unconditionally, so the color survives while the
                // control does not exist yet, and the getter's fallback path returns it.
                base.BackColor = value;
                // When attached, the same color is also pushed into the control, converted to an
                // OLE color. This path makes no PropsValid check, unlike the getter.
                if (this.ocx != null)
                {
                    this.ocx.BackColor = GetOleColorFromColor(value);
                }
            }
        }

        /// <summary>
        /// Raised only through RaiseOnShowLiveActionTipMessage. Subscribers receive whatever sender
        /// and event object reach that method.
        /// </summary>
        public event _DDoccameraOcxEvents_ShowLiveActionTipMessageEventHandler ShowLiveActionTipMessage;
        /// <summary>
        /// Raised only through RaiseOnInitFaceMatchEvent, so it fires only while the sink
        /// connection made in CreateSink is live.
        /// </summary>
        public event _DDoccameraOcxEvents_InitFaceMatchEventEventHandler InitFaceMatchEvent;
        /// <summary>
        /// Raised only through RaiseOnInitLivingBodyEvent. If CreateSink failed, nothing ever
        /// reaches it, although the method calls still work.
        /// </summary>
        public event _DDoccameraOcxEvents_InitLivingBodyEventEventHandler InitLivingBodyEvent;

        /// <summary>
        /// Like every method below, this first checks ocx. While ocx is null, which is the state
        /// before AttachInterfaces succeeds or after its cast failed, it throws
        /// InvalidActiveXStateException naming the method and marking it as a method call.
        /// Otherwise the arguments pass through unchanged and the control's string comes back as
        /// is.
        /// </summary>
        public virtual string sGetAllFormatFiles(string path, string format)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetAllFormatFiles", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                // The result is not examined. A failing COM call still surfaces as the exception
                // that interop raises for a failed HRESULT, since nothing here catches it.
                string ret = (string)(ocx.sGetAllFormatFiles(path, format));
                return ret;
            }
        }
        /// <summary>
        /// Returns the control's short status code uninterpreted; the meaning of each value comes
        /// from the control.
        /// </summary>
        public virtual short iGetPaperStatue()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iGetPaperStatue", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iGetPaperStatue());
                return ret;
            }
        }

        /// <summary>
        /// All seven values, including the user name and password, are forwarded exactly as given.
        /// The int result is the control's own code, and a failure value is never turned into an
        /// exception here.
        /// </summary>
        public virtual int UploadToFtpServerCtrl(string szLocalPath, string szServerPath, string szUserName, string szUserPwd, int nPort, string szVirPath, bool bAutoCreate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("UploadToFtpServerCtrl", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.UploadToFtpServerCtrl(szLocalPath, szServerPath, szUserName, szUserPwd, nPort, szVirPath, bAutoCreate));
                return ret;
            }
        }

        /// <summary>
        /// bInitLivingBody and bUnInitLivingBody are independent forwards. The wrapper records
        /// nothing about whether initialization happened, so a repeated or out-of-order call goes
        /// straight to the control.
        /// </summary>
        public virtual bool bInitLivingBody()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bInitLivingBody", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bInitLivingBody());
                return ret;
            }
        }

        /// <summary>
        /// Nothing here blocks a second call or a call made without a prior bInitLivingBody; the
        /// control alone decides what such a call returns.
        /// </summary>
        public virtual bool bUnInitLivingBody()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bUnInitLivingBody", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bUnInitLivingBody());
                return ret;
            }
        }

        /// <summary>
        /// Both thresholds are single-precision floats passed unchanged. No range check is made
        /// here, so any value, including negative or NaN, reaches the control as given.
        /// </summary>
        public virtual bool bLivingBodyDetect(float visThreshold, float nirThreshold)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bLivingBodyDetect", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bLivingBodyDetect(visThreshold, nirThreshold));
                return ret;
            }
        }

        /// <summary>
        /// index is a short, so only -32768 to 32767 can be passed; a caller holding an int must
        /// cast it, and for instance 40000 becomes -25536.
        /// </summary>
        public virtual bool bStartPlay4(short index)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlay4", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlay4(index));
                return ret;
            }
        }

        /// <summary>
        /// The wrapper holds no play state, so this stop is forwarded whether or not a matching
        /// start was made through it.
        /// </summary>
        public virtual bool bStopPlay4()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStopPlay4", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStopPlay4());
                return ret;
            }
        }

        /// <summary>
        /// sRotate is forwarded as a raw short without normalizing, so for example 450 reaches the
        /// control as 450, not reduced to 90.
        /// </summary>
        public virtual bool bStartPlay5(short sRotate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlay5", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlay5(sRotate));
                return ret;
            }
        }

        /// <summary>
        /// The control's int code is returned directly. Apart from the null-control check and
        /// interop's own exceptions, the wrapper raises no error of its own.
        /// </summary>
        public virtual int lInitLiveAction()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lInitLiveAction", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lInitLiveAction());
                return ret;
            }
        }

        /// <summary>
        /// A separate forward from lInitLiveAction; the wrapper does not check that initialization
        /// happened first.
        /// </summary>
        public virtual int lStartLiveAction()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lStartLiveAction", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lStartLiveAction());
                return ret;
            }
        }

        /// <summary>
        /// type is an int here, while sCustomOCRTemplate takes a short type, so values valid here
        /// may not fit the narrower parameter there.
        /// </summary>
        public virtual string sOCRRecognizeIDCard(string imagePath, string headerFilePath, int type)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sOCRRecognizeIDCard", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sOCRRecognizeIDCard(imagePath, headerFilePath, type));
                return ret;
            }
        }

        /// <summary>
        /// Same argument order as sOCRRecognizeIDCard, image path then header path then type, but
        /// type is a short.
        /// </summary>
        public virtual string sCustomOCRTemplate(string imagePath, string headerFilePath, short type)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sCustomOCRTemplate", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sCustomOCRTemplate(imagePath, headerFilePath, type));
                return ret;
            }
        }

        /// <summary>
        /// Despite the v prefix, this returns the control's bool; prefixes in this class are not a
        /// reliable guide to return types.
        /// </summary>
        public virtual bool vSetWaterPrintPhoto(short iflag, string filePath, int iposX, int iposY)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetWaterPrintPhoto", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.vSetWaterPrintPhoto(iflag, filePath, iposX, iposY));
                return ret;
            }
        }

        /// <summary>
        /// Both index and flag are shorts, forwarded in this order without range checks.
        /// </summary>
        public virtual bool bSetLiveActionItem(short index, short flag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSetLiveActionItem", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSetLiveActionItem(index, flag));
                return ret;
            }
        }

        /// <summary>
        /// Same shape as bStartPlay5: one short rotation forwarded, the control's bool returned.
        /// </summary>
        public virtual bool bStartPlay6(short sRotate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlay6", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlay6(sRotate));
                return ret;
            }
        }

        /// <summary>
        /// Takes no arguments, so the answer comes entirely from the control's current state; this
        /// wrapper stores nothing it could consult.
        /// </summary>
        public virtual bool bIsFindFace()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bIsFindFace", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bIsFindFace());
                return ret;
            }
        }

        /// <summary>
        /// Paths and mode pass through unchanged. Nothing here checks that inFilePath exists or
        /// that outFilePath differs from it.
        /// </summary>
        public virtual int lEncryptPhoto(string inFilePath, string outFilePath, int mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lEncryptPhoto", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lEncryptPhoto(inFilePath, outFilePath, mode));
                return ret;
            }
        }

        /// <summary>
        /// Uses the same argument order as lEncryptPhoto: input path, output path, then mode.
        /// </summary>
        public virtual int lDecryptPhoto(string inFilePath, string outFilePath, int mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lDecryptPhoto", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lDecryptPhoto(inFilePath, outFilePath, mode));
                return ret;
            }
        }

        /// <summary>
        /// The existence check runs inside the control, not through System.IO, so relative paths
        /// are resolved however the control resolves them.
        /// </summary>
        public virtual bool bFileIsExist(string filePath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bFileIsExist", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bFileIsExist(filePath));
                return ret;
            }
        }

        /// <summary>
        /// Takes a short index and returns a short; no bounds check is made on the index before it
        /// is forwarded.
        /// </summary>
        public virtual short getVideoCaptureFilter(short index)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("getVideoCaptureFilter", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.getVideoCaptureFilter(index));
                return ret;
            }
        }

        /// <summary>
        /// Despite the b prefix, this returns a short, not a bool, so callers must compare the
        /// result as a number.
        /// </summary>
        public virtual short bSplitPicture(string filePath, string outPath, short mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSplitPicture", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.bSplitPicture(filePath, outPath, mode));
                return ret;
            }
        }

        /// <summary>
        /// filepaths is a single string, so several paths must be packed into it in whatever form
        /// the control accepts; nothing here splits or validates it.
        /// </summary>
        public virtual short iMergePictures(string filepaths, string filePath, short type, string outFilePath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iMergePictures", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iMergePictures(filepaths, filePath, type, outFilePath));
                return ret;
            }
        }

        /// <summary>
        /// Takes no input, so the string comes from state already held inside the control.
        /// </summary>
        public virtual string GetEnglishName()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetEnglishName", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetEnglishName());
                return ret;
            }
        }

        /// <summary>
        /// No arguments; one string is read from the control's current state and returned
        /// unchanged.
        /// </summary>
        public virtual string GetPassportCode()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetPassportCode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetPassportCode());
                return ret;
            }
        }

        /// <summary>
        /// Returns a string, so any numeric use requires the caller to parse it.
        /// </summary>
        public virtual string GetPassportSignFrequency()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetPassportSignFrequency", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetPassportSignFrequency());
                return ret;
            }
        }

        /// <summary>
        /// Paired with UnLoadOcrEngine. Neither call is tracked here, so whether the engine is
        /// loaded is known only to the control.
        /// </summary>
        public virtual bool InitOcrEngine()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("InitOcrEngine", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.InitOcrEngine());
                return ret;
            }
        }

        /// <summary>
        /// pcData is an int passed by value, so the control cannot return a new value through it.
        /// Only plDataLen is by reference, and after the call it holds what the control wrote.
        /// </summary>
        public virtual bool bGetFrameEx(int pcData, ref int plDataLen)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bGetFrameEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                // Forwarding with ref hands the caller's own variable to the control, so any write
                // the control makes lands in that variable.
                bool ret = (bool)(ocx.bGetFrameEx(pcData, ref plDataLen));
                return ret;
            }
        }

        /// <summary>
        /// Returns void, so the control's outcome is not reported. The only failures a caller sees
        /// are the null-control exception or an interop exception.
        /// </summary>
        public virtual void vSetRecSizeMode(int mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetRecSizeMode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetRecSizeMode(mode);
            }
        }

        /// <summary>
        /// path is neither checked nor created here, and haveAudio is forwarded as a plain bool.
        /// </summary>
        public virtual bool bStartRecEx(string path, bool haveAudio)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartRecEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartRecEx(path, haveAudio));
                return ret;
            }
        }

        /// <summary>
        /// The port is given on this call itself; the wrapper does not fill it from an earlier
        /// vSetIDCardPort.
        /// </summary>
        public virtual int ReadCard(int nPort, string szPhotoPath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("ReadCard", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.ReadCard(nPort, szPhotoPath));
                return ret;
            }
        }

        /// <summary>
        /// Returns a string read from the control's state. Its content depends on what the control
        /// currently holds, not on anything stored in this wrapper.
        /// </summary>
        public virtual string GetName()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetName", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetName());
                return ret;
            }
        }

        /// <summary>
        /// GetSex returns a string and GetSexN a short; each is a separate call to the control.
        /// </summary>
        public virtual string GetSex()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetSex", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetSex());
                return ret;
            }
        }

        /// <summary>
        /// Short counterpart of GetSex. The number is returned uninterpreted.
        /// </summary>
        public virtual short GetSexN()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetSexN", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.GetSexN());
                return ret;
            }
        }

        /// <summary>
        /// String form. GetFolkN gives a short form through a separate round trip.
        /// </summary>
        public virtual string GetFolk()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetFolk", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetFolk());
                return ret;
            }
        }

        /// <summary>
        /// Short counterpart of GetFolk; the two are read independently and are not cross-checked
        /// here.
        /// </summary>
        public virtual short GetFolkN()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetFolkN", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.GetFolkN());
                return ret;
            }
        }

        /// <summary>
        /// Reads one string from the control's current state and returns it unchanged.
        /// </summary>
        public virtual string GetCode()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetCode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetCode());
                return ret;
            }
        }

        /// <summary>
        /// Year, month and day come back as three separate strings; combining them is left to the
        /// caller, and GetBirthDate offers a single-string form.
        /// </summary>
        public virtual string GetBirthYear()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetBirthYear", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetBirthYear());
                return ret;
            }
        }

        /// <summary>
        /// The month is returned as a string, so any leading zero or other formatting is whatever
        /// the control produced.
        /// </summary>
        public virtual string GetBirthMonth()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetBirthMonth", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetBirthMonth());
                return ret;
            }
        }

        /// <summary>
        /// Third of the three date-part reads; each part is a separate call to the control.
        /// </summary>
        public virtual string GetBirthDay()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetBirthDay", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetBirthDay());
                return ret;
            }
        }

        /// <summary>
        /// Returns the control's string unchanged, with no trimming or encoding change.
        /// </summary>
        public virtual string GetAddress()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetAddress", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetAddress());
                return ret;
            }
        }

        /// <summary>
        /// One string from the control's state; an empty result is passed on rather than treated as
        /// an error.
        /// </summary>
        public virtual string GetAgency()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetAgency", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetAgency());
                return ret;
            }
        }

        /// <summary>
        /// Single-string form; GetValidBegin and GetValidEnd read two parts of it separately.
        /// </summary>
        public virtual string GetValid()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetValid", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetValid());
                return ret;
            }
        }

        /// <summary>
        /// Read independently of GetValidEnd, so the two values come from two round trips to the
        /// control.
        /// </summary>
        public virtual string GetValidBegin()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetValidBegin", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetValidBegin());
                return ret;
            }
        }

        /// <summary>
        /// Returns the control's string without parsing it into a date.
        /// </summary>
        public virtual string GetValidEnd()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetValidEnd", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetValidEnd());
                return ret;
            }
        }

        /// <summary>
        /// Returns the control's int code. Reading values after it goes through GetNewAddress,
        /// which is a separate call.
        /// </summary>
        public virtual int ReadNewAppMsg()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("ReadNewAppMsg", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.ReadNewAppMsg());
                return ret;
            }
        }

        /// <summary>
        /// iIndex selects which value to read and is forwarded without any bounds check.
        /// </summary>
        public virtual string GetNewAddress(int iIndex)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetNewAddress", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetNewAddress(iIndex));
                return ret;
            }
        }

        /// <summary>
        /// The buffer comes back as a string; no decoding into bytes or an image happens here.
        /// </summary>
        public virtual string GetPhotobuf()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetPhotobuf", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetPhotobuf());
                return ret;
            }
        }

        /// <summary>
        /// Like GetPhotobuf, returns a string with no decoding here; converting it is the caller's
        /// job.
        /// </summary>
        public virtual string GetJPGPhotobuf()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetJPGPhotobuf", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetJPGPhotobuf());
                return ret;
            }
        }

        /// <summary>
        /// iPrintType is forwarded as an int and the control's int result is returned
        /// uninterpreted.
        /// </summary>
        public virtual int PrintCard(int iPrintType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("PrintCard", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.PrintCard(iPrintType));
                return ret;
            }
        }

        /// <summary>
        /// Returns a string; no conversion into binary data happens here.
        /// </summary>
        public virtual string GetFPData()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetFPData", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetFPData());
                return ret;
            }
        }

        /// <summary>
        /// One string read from the control and returned unchanged.
        /// </summary>
        public virtual string GetSAMID()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetSAMID", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetSAMID());
                return ret;
            }
        }

        /// <summary>
        /// Single-string birth date, parallel to the three GetBirth part methods.
        /// </summary>
        public virtual string GetBirthDate()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetBirthDate", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.GetBirthDate());
                return ret;
            }
        }

        /// <summary>
        /// Takes a mode just as iInitFaceMatch does; nothing here checks that the two calls use the
        /// same mode.
        /// </summary>
        public virtual int iUnInitFaceMatch(int mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iUnInitFaceMatch", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.iUnInitFaceMatch(mode));
                return ret;
            }
        }

        /// <summary>
        /// Stores nothing locally. lGetIDCardPort reads the value back from the control, so a value
        /// set here is visible there only if the control keeps it.
        /// </summary>
        public virtual void vSetIDCardPort(int nPort)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetIDCardPort", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetIDCardPort(nPort);
            }
        }

        /// <summary>
        /// The port is read back from the control itself, not from a cached field.
        /// </summary>
        public virtual int lGetIDCardPort()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetIDCardPort", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetIDCardPort());
                return ret;
            }
        }

        /// <summary>
        /// One short rotation forwarded unchanged; the control's bool is returned.
        /// </summary>
        public virtual bool bStartPlay3(short sRotate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlay3", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlay3(sRotate));
                return ret;
            }
        }

        /// <summary>
        /// Adds suffixType to the five arguments of iTWGetImage. Both forward every argument
        /// unchanged and in order.
        /// </summary>
        public virtual int iTWGetImageEx(int hideUI, int colorType, int fileType, string imagePath, string imageName, int suffixType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iTWGetImageEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.iTWGetImageEx(hideUI, colorType, fileType, imagePath, imageName, suffixType));
                return ret;
            }
        }

        /// <summary>
        /// Here bRetUI is a short while bWaitUI is a bool, unlike the later upload methods where
        /// both are bool. usPort is a short, so ports above 32767 cannot be expressed; 50000 cast
        /// to short arrives as -15536.
        /// </summary>
        public virtual bool bUpLoadData(string fileName, string serverName, short usPort, string objectName, bool bWaitUI, short bRetUI)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bUpLoadData", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bUpLoadData(fileName, serverName, usPort, objectName, bWaitUI, bRetUI));
                return ret;
            }
        }

        /// <summary>
        /// Takes no arguments and returns nothing; any effect happens only inside the control.
        /// </summary>
        public virtual void ResizeVideoWindow()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("ResizeVideoWindow", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.ResizeVideoWindow();
            }
        }

        /// <summary>
        /// The file name comes first and the Base64 text second. Swapping them would pass the text
        /// as the path. This is the reverse direction of Base64Encode, which takes a file and
        /// returns text.
        /// </summary>
        public virtual bool Base64Decode(string fileName, string base64Encode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("Base64Decode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.Base64Decode(fileName, base64Encode));
                return ret;
            }
        }

        /// <summary>
        /// fileName is not checked here; the control's bool is the only result.
        /// </summary>
        public virtual bool OpenFile(string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("OpenFile", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.OpenFile(fileName));
                return ret;
            }
        }

        /// <summary>
        /// usPort is an int here, so ports above 32767 can be passed, unlike bUpLoadImage,
        /// bUpLoadImageEx and bUpLoadData. All eight arguments are forwarded in order.
        /// </summary>
        public virtual bool bUpLoadImageEx4(string fileName, string serverName, int usPort, string objectName, short upLoadType, string upLoadPara, bool bWaitUI, bool bRetUI)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bUpLoadImageEx4", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bUpLoadImageEx4(fileName, serverName, usPort, objectName, upLoadType, upLoadPara, bWaitUI, bRetUI));
                return ret;
            }
        }

        /// <summary>
        /// Takes no arguments; the control alone decides which device ends up selected.
        /// </summary>
        public virtual bool bTWSelectDevice()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bTWSelectDevice", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bTWSelectDevice());
                return ret;
            }
        }

        /// <summary>
        /// Five arguments forwarded in order: three ints, then the image path and image name.
        /// </summary>
        public virtual int iTWGetImage(int hideUI, int colorType, int fileType, string imagePath, string imageName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iTWGetImage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.iTWGetImage(hideUI, colorType, fileType, imagePath, imageName));
                return ret;
            }
        }

        /// <summary>
        /// isGray is a bool and compress an int; both are forwarded without validation.
        /// </summary>
        public virtual bool bMultiTIF(string inPath, bool isGray, int compress, string outPath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bMultiTIF", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bMultiTIF(inPath, isGray, compress, outPath));
                return ret;
            }
        }

        public virtual bool GetVideo(short itype, ref int value, ref int min, ref int max, ref int @default, ref int step)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetVideo", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                // Each ref variable is handed to the control, so whatever the control writes, or
                // leaves untouched, is what the caller sees afterwards.
                bool ret = (bool)(ocx.GetVideo(itype, ref value, ref min, ref max, ref @default, ref step));
                return ret;
            }
        }

        /// <summary>
        /// Takes shorts while GetVideo reports ints, so a value read there above 32767 cannot be
        /// written back without narrowing; 40000 cast to short becomes -25536.
        /// </summary>
        public virtual bool SetVideo(short itype, short value, short setDefault)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("SetVideo", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.SetVideo(itype, value, setDefault));
                return ret;
            }
        }

        /// <summary>
        /// Same shape as GetVideo: five by-reference ints filled by the control. vSetCamreCtl is
        /// the matching setter and takes shorts.
        /// </summary>
        public virtual bool GetCamreCtl(short itype, ref int value, ref int min, ref int max, ref int @default, ref int step)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("GetCamreCtl", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.GetCamreCtl(itype, ref value, ref min, ref max, ref @default, ref step));
                return ret;
            }
        }

        /// <summary>
        /// Five values forwarded in order: the image path, two shorts, the output path and a short.
        /// </summary>
        public virtual bool bImageHandle(string imagePathName, short iLanguageType, short iFileType, string filePathName, short fileinfo)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bImageHandle", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bImageHandle(imagePathName, iLanguageType, iFileType, filePathName, fileinfo));
                return ret;
            }
        }

        /// <summary>
        /// Three values forwarded; fileinfo is a short, not a bool.
        /// </summary>
        public virtual bool bMakePdf(string imagePathName, string filePathName, short fileinfo)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bMakePdf", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bMakePdf(imagePathName, filePathName, fileinfo));
                return ret;
            }
        }

        /// <summary>
        /// type is a short forwarded unchanged; the control's bool is returned.
        /// </summary>
        public virtual bool ImageFormatConversion(string inPath, string outPath, short type)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("ImageFormatConversion", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.ImageFormatConversion(inPath, outPath, type));
                return ret;
            }
        }

        /// <summary>
        /// The cookie parameter is a plain string argument. Inside this method it hides the class's
        /// cookie field, so the name refers to the argument, not to the event connection.
        /// </summary>
        public virtual string sUpLoadImageEx5(string fileName, string serverName, int usPort, string objectName, short upLoadType, string upLoadPara, string cookie, bool bWaitUI, bool bRetUI)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sUpLoadImageEx5", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sUpLoadImageEx5(fileName, serverName, usPort, objectName, upLoadType, upLoadPara, cookie, bWaitUI, bRetUI));
                return ret;
            }
        }

        /// <summary>
        /// codeType is forwarded as an int. The method returns void, so whether the control
        /// accepted it is not reported.
        /// </summary>
        public virtual void vSetUpLoadImageCode(int codeType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetUpLoadImageCode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetUpLoadImageCode(codeType);
            }
        }

        /// <summary>
        /// Despite the On prefix, this is an ordinary public method forwarding one path; it raises
        /// no event.
        /// </summary>
        public virtual void OnBMPTOTIF(string path)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("OnBMPTOTIF", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.OnBMPTOTIF(path);
            }
        }

        /// <summary>
        /// imageType is a short, width and height are ints, and all three are forwarded in this
        /// order.
        /// </summary>
        public virtual string sGetImageBase64Ex(short imageType, int imageWidth, int imageHeight)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetImageBase64Ex", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetImageBase64Ex(imageType, imageWidth, imageHeight));
                return ret;
            }
        }

        /// <summary>
        /// The parameters run left, right, top, bottom, not the left, top, right, bottom order of
        /// System.Drawing.Rectangle, and they are forwarded in exactly this order.
        /// </summary>
        public virtual void vSetFaceRect(int left, int right, int top, int bottom)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetFaceRect", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetFaceRect(left, right, top, bottom);
            }
        }

        /// <summary>
        /// One int forwarded. With a void return, the control's response to an unsupported mode is
        /// not visible here.
        /// </summary>
        public virtual void vSetIDCardMergeMode(int iIDCardMergeMode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetIDCardMergeMode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetIDCardMergeMode(iIDCardMergeMode);
            }
        }

        /// <summary>
        /// The port is a string here, not a number, unlike UploadToFtpServerCtrl's int nPort. The
        /// remote ftpPath comes before the local savePath.
        /// </summary>
        public virtual short iDownloadFileFromFtp(string host, string port, string userName, string password, string ftpPath, string savePath, string fileName, bool uiFlag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iDownloadFileFromFtp", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iDownloadFileFromFtp(host, port, userName, password, ftpPath, savePath, fileName, uiFlag));
                return ret;
            }
        }

        /// <summary>
        /// Returns a short code. The server address, cAFileName and fileName are forwarded as
        /// given.
        /// </summary>
        public virtual short iUpLoadImageByHttps(string serverUrl, string cAFileName, string fileName, bool bWaitUI, bool bRetUI)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iUpLoadImageByHttps", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iUpLoadImageByHttps(serverUrl, cAFileName, fileName, bWaitUI, bRetUI));
                return ret;
            }
        }

        /// <summary>
        /// InitFaceMatchEvent is declared on this class, but whether this call leads the control to
        /// raise it is up to the control.
        /// </summary>
        public virtual int iInitFaceMatch(int mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iInitFaceMatch", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.iInitFaceMatch(mode));
                return ret;
            }
        }

        /// <summary>
        /// No arguments; the control's int result is returned as the only outcome.
        /// </summary>
        public virtual int iReadIDC()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iReadIDC", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.iReadIDC());
                return ret;
            }
        }

        /// <summary>
        /// Takes no input, so the match works on state already held by the control.
        /// </summary>
        public virtual int lFingerMatch()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lFingerMatch", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lFingerMatch());
                return ret;
            }
        }

        /// <summary>
        /// One image path forwarded; the int result is the control's value, returned unchanged.
        /// </summary>
        public virtual int lFaceMatch(string imagePath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lFaceMatch", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lFaceMatch(imagePath));
                return ret;
            }
        }

        /// <summary>
        /// The cookie parameter here is a string argument that hides the class's cookie field
        /// within this method.
        /// </summary>
        public virtual bool bOpenPhotographsExe(string serverName, string serverPort, string reqUrl, string cookie, string baseFileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bOpenPhotographsExe", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bOpenPhotographsExe(serverName, serverPort, reqUrl, cookie, baseFileName));
                return ret;
            }
        }

        /// <summary>
        /// The host's About command reaches this method through the delegate registered in the
        /// constructor. Before attach it throws, like the other methods.
        /// </summary>
        public virtual void AboutBox()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("AboutBox", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.AboutBox();
            }
        }

        /// <summary>
        /// url and path are forwarded unchanged, and the int code is the control's own.
        /// </summary>
        public virtual int iDownloadFileFromHttp(string url, string path)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iDownloadFileFromHttp", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.iDownloadFileFromHttp(url, path));
                return ret;
            }
        }

        /// <summary>
        /// Both image paths are forwarded in order, and the int result is returned uninterpreted.
        /// </summary>
        public virtual int lImageMatch(string image1, string image2)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lImageMatch", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lImageMatch(image1, image2));
                return ret;
            }
        }

        /// <summary>
        /// Counterpart of InitOcrEngine. Nothing here prevents calling it when no engine was
        /// loaded.
        /// </summary>
        public virtual bool UnLoadOcrEngine()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("UnLoadOcrEngine", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.UnLoadOcrEngine());
                return ret;
            }
        }

        /// <summary>
        /// The sizes are forwarded even when isSet is false; what the control does with them in
        /// that case is its own affair.
        /// </summary>
        public virtual void vSetSavePictureSize(bool isSet, float width, float height)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetSavePictureSize", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetSavePictureSize(isSet, width, height);
            }
        }

        /// <summary>
        /// One string forwarded; the control's bool is the only result.
        /// </summary>
        public virtual bool bSetMerchantID(string id)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSetMerchantID", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSetMerchantID(id));
                return ret;
            }
        }

        /// <summary>
        /// randVal is a string and mode a short; the control's string is returned unchanged.
        /// </summary>
        public virtual string sGetCheckCode(string randVal, short mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetCheckCode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetCheckCode(randVal, mode));
                return ret;
            }
        }

        /// <summary>
        /// A short rate and a bool flag, forwarded in that order.
        /// </summary>
        public virtual void vSetRecFrameRate(short iFrameRate, bool flag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetRecFrameRate", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetRecFrameRate(iFrameRate, flag);
            }
        }

        /// <summary>
        /// Six shorts: an index, two corner points and a language. Coordinates above 32767 cannot
        /// be expressed.
        /// </summary>
        public virtual bool bSetOcrItemRect(short index, short x1, short y1, short x2, short y2, short iLanguage)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSetOcrItemRect", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSetOcrItemRect(index, x1, y1, x2, y2, iLanguage));
                return ret;
            }
        }

        /// <summary>
        /// Like the other OCR group calls, this is a separate forward. The wrapper enforces no
        /// order among number, rect, load, start, read and unload.
        /// </summary>
        public virtual bool bStartOcrGroup()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartOcrGroup", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartOcrGroup());
                return ret;
            }
        }

        /// <summary>
        /// index is a short forwarded without a bounds check, and the string is returned unchanged.
        /// </summary>
        public virtual string sGetOcrItem(short index)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetOcrItem", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetOcrItem(index));
                return ret;
            }
        }

        /// <summary>
        /// Returns the control's bool. Nothing here records that a group is loaded.
        /// </summary>
        public virtual bool bLoadOcrGroup()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bLoadOcrGroup", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bLoadOcrGroup());
                return ret;
            }
        }

        /// <summary>
        /// Forwarded even when no group was loaded through this wrapper.
        /// </summary>
        public virtual bool bUnLoadOcrGroup()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bUnLoadOcrGroup", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bUnLoadOcrGroup());
                return ret;
            }
        }

        /// <summary>
        /// index is a short; the control's bool is returned.
        /// </summary>
        public virtual bool SetOCRVideoPaperSize(short index)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("SetOCRVideoPaperSize", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.SetOCRVideoPaperSize(index));
                return ret;
            }
        }

        /// <summary>
        /// Two shorts and an output path are forwarded in order.
        /// </summary>
        public virtual bool bOCROnline(short iLanguageType, short iFileType, string filePathName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bOCROnline", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bOCROnline(iLanguageType, iFileType, filePathName));
                return ret;
            }
        }

        /// <summary>
        /// One short forwarded; the control's string is returned as is.
        /// </summary>
        public virtual string sOCRToString(short iLanguageType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sOCRToString", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sOCRToString(iLanguageType));
                return ret;
            }
        }

        /// <summary>
        /// number is a short, so counts above 32767 cannot be passed.
        /// </summary>
        public virtual bool bSetOcrGroupNumber(short number)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSetOcrGroupNumber", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSetOcrGroupNumber(number));
                return ret;
            }
        }

        /// <summary>
        /// X and Y come from two separate round trips to the control, each for the same devIndex.
        /// </summary>
        public virtual short iGetResolutionX(short devIndex)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iGetResolutionX", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iGetResolutionX(devIndex));
                return ret;
            }
        }

        /// <summary>
        /// Y counterpart of iGetResolutionX, read in its own call.
        /// </summary>
        public virtual short iGetResolutionY(short devIndex)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iGetResolutionY", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iGetResolutionY(devIndex));
                return ret;
            }
        }

        /// <summary>
        /// isOpen is a short, not a bool, so callers pass a number.
        /// </summary>
        public virtual bool bOCRIDPhoto(short direction, string filePath, short isOpen)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bOCRIDPhoto", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bOCRIDPhoto(direction, filePath, isOpen));
                return ret;
            }
        }

        /// <summary>
        /// bps is a short, limiting it to 32767 at most.
        /// </summary>
        public virtual void vSetRecX264BPS(short bps)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetRecX264BPS", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetRecX264BPS(bps);
            }
        }

        /// <summary>
        /// Three shorts forwarded positionally: preset, turning and profile.
        /// </summary>
        public virtual void vSetRecX264Para(short preset, short turning, short profile)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetRecX264Para", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetRecX264Para(preset, turning, profile);
            }
        }

        /// <summary>
        /// mp3Path is not checked or created here.
        /// </summary>
        public virtual bool bStartRecMp3(string mp3Path)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartRecMp3", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartRecMp3(mp3Path));
                return ret;
            }
        }

        /// <summary>
        /// Returns the control's bool. Recording state is not tracked by the wrapper.
        /// </summary>
        public virtual bool bPauseRec()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bPauseRec", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bPauseRec());
                return ret;
            }
        }

        /// <summary>
        /// Forwarded whether or not a pause was issued through this wrapper.
        /// </summary>
        public virtual bool bResumeRec()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bResumeRec", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bResumeRec());
                return ret;
            }
        }

        /// <summary>
        /// Setter matching GetCamreCtl. It returns void, so whether the value was accepted is not
        /// reported.
        /// </summary>
        public virtual void vSetCamreCtl(short itype, short value, short setDefault)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetCamreCtl", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetCamreCtl(itype, value, setDefault);
            }
        }

        /// <summary>
        /// Three ints follow the two paths; all five are forwarded in this order.
        /// </summary>
        public virtual bool bRevisePictureResolution(string inPath, string outPath, int iWidtch, int iHeight, int iDPI)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bRevisePictureResolution", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bRevisePictureResolution(inPath, outPath, iWidtch, iHeight, iDPI));
                return ret;
            }
        }

        /// <summary>
        /// The font is passed as one string and forwarded without parsing.
        /// </summary>
        public virtual void vSetWritePrintFont(string lfont)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetWritePrintFont", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetWritePrintFont(lfont);
            }
        }

        /// <summary>
        /// Two shorts, flag then size, forwarded in order.
        /// </summary>
        public virtual void vRepairEdgeFlag(short flag, short size)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vRepairEdgeFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vRepairEdgeFlag(flag, size);
            }
        }

        /// <summary>
        /// Same argument shape as vRepairEdgeFlag: flag first, then the size.
        /// </summary>
        public virtual void vRepairEdgeWBFlag(short flag, short repairEdgeSize)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vRepairEdgeWBFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vRepairEdgeWBFlag(flag, repairEdgeSize);
            }
        }

        /// <summary>
        /// hwnd is an int, so a Control.Handle, which is an IntPtr, must be converted, for example
        /// with ToInt32, which throws OverflowException when the value does not fit.
        /// </summary>
        public virtual bool bAVPreviewHWND(int hwnd, int iCamaraOpenType, int iVideoResolution)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bAVPreviewHWND", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bAVPreviewHWND(hwnd, iCamaraOpenType, iVideoResolution));
                return ret;
            }
        }

        /// <summary>
        /// Two ints forwarded without range checks.
        /// </summary>
        public virtual bool bAVPreview(int iCamaraOpenType, int iVideoResolution)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bAVPreview", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bAVPreview(iCamaraOpenType, iVideoResolution));
                return ret;
            }
        }

        /// <summary>
        /// Forwarded even when no preview was started through this wrapper.
        /// </summary>
        public virtual bool bStopPreview()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStopPreview", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStopPreview());
                return ret;
            }
        }

        /// <summary>
        /// Four strings: JPG path and name, then TIF path and name.
        /// </summary>
        public virtual bool bSaveJpgAndTIF(string jpgPath, string jpgName, string tifPath, string tifName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveJpgAndTIF", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveJpgAndTIF(jpgPath, jpgName, tifPath, tifName));
                return ret;
            }
        }

        /// <summary>
        /// One image path forwarded; the result is the control's bool.
        /// </summary>
        public virtual bool bImageDisp(string imgPath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bImageDisp", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bImageDisp(imgPath));
                return ret;
            }
        }

        /// <summary>
        /// Same arguments as bUpLoadData, except that bRetUI is a bool here and the result is a
        /// string. usPort is still a short.
        /// </summary>
        public virtual string sUpLoadData(string fileName, string serverName, short usPort, string objectName, bool bWaitUI, bool bRetUI)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sUpLoadData", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sUpLoadData(fileName, serverName, usPort, objectName, bWaitUI, bRetUI));
                return ret;
            }
        }

        /// <summary>
        /// Adds upLoadData between objectName and the two UI flags. usPort is limited to the short
        /// range.
        /// </summary>
        public virtual string sUpLoadImageEx3(string fileName, string serverName, short usPort, string objectName, string upLoadData, bool bWaitUI, bool bRetUI)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sUpLoadImageEx3", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sUpLoadImageEx3(fileName, serverName, usPort, objectName, upLoadData, bWaitUI, bRetUI));
                return ret;
            }
        }

        /// <summary>
        /// Reads the flag that vSetImageDispFlag sets, directly from the control rather than from a
        /// cached copy.
        /// </summary>
        public virtual bool bGetImageDispFlag()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bGetImageDispFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bGetImageDispFlag());
                return ret;
            }
        }

        /// <summary>
        /// Returns the control's string unchanged.
        /// </summary>
        public virtual string sGetSerialNum()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetSerialNum", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetSerialNum());
                return ret;
            }
        }

        /// <summary>
        /// mode is a short. With a void return, the control's reaction is not reported.
        /// </summary>
        public virtual void vSetZoomMode(short mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetZoomMode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetZoomMode(mode);
            }
        }

        /// <summary>
        /// One bool forwarded unchanged.
        /// </summary>
        public virtual void vSetDispErrorUiFlag(bool flag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetDispErrorUiFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetDispErrorUiFlag(flag);
            }
        }

        /// <summary>
        /// Width and height are ints forwarded in that order.
        /// </summary>
        public virtual void vSetRecSize(int width, int height)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetRecSize", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetRecSize(width, height);
            }
        }

        /// <summary>
        /// Four shorts for two corner points; coordinates above 32767 cannot be expressed.
        /// </summary>
        public virtual bool bSetImageAreaSFZ(short iX1, short iY1, short iX2, short iY2)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSetImageAreaSFZ", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSetImageAreaSFZ(iX1, iY1, iX2, iY2));
                return ret;
            }
        }

        /// <summary>
        /// Setter for the flag that bGetRemoveGBFlag reads back from the control.
        /// </summary>
        public virtual void vSetRemoveGBFlag(bool bFlag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetRemoveGBFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetRemoveGBFlag(bFlag);
            }
        }

        /// <summary>
        /// Returns the control's current flag, not a value cached here.
        /// </summary>
        public virtual bool bGetRemoveGBFlag()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bGetRemoveGBFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bGetRemoveGBFlag());
                return ret;
            }
        }

        /// <summary>
        /// devIndex first, then compressType; both are shorts.
        /// </summary>
        public virtual void vSetVideoCompressTypeEx(short devIndex, short compressType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetVideoCompressTypeEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetVideoCompressTypeEx(devIndex, compressType);
            }
        }

        /// <summary>
        /// Per-device form of vSetResolution, with the device index first.
        /// </summary>
        public virtual void vSetResolutionEx(short devIndex, short resolutionType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetResolutionEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetResolutionEx(devIndex, resolutionType);
            }
        }

        /// <summary>
        /// Returns the control's string unchanged.
        /// </summary>
        public virtual string sGetVersion()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetVersion", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetVersion());
                return ret;
            }
        }

        /// <summary>
        /// The path comes from the control, not from System.IO.
        /// </summary>
        public virtual string sGetTempPath()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetTempPath", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetTempPath());
                return ret;
            }
        }

        /// <summary>
        /// Takes int corners, and the four lGetSelectArea getters read each coordinate back in its
        /// own call.
        /// </summary>
        public virtual bool bSetSelectArea(int iX1, int iY1, int iX2, int iY2)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSetSelectArea", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSetSelectArea(iX1, iY1, iX2, iY2));
                return ret;
            }
        }

        /// <summary>
        /// Reads one coordinate; a full rectangle needs all four getters, each a separate round
        /// trip.
        /// </summary>
        public virtual int lGetSelectAreaX1()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetSelectAreaX1", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetSelectAreaX1());
                return ret;
            }
        }

        /// <summary>
        /// Second coordinate of the area set through bSetSelectArea.
        /// </summary>
        public virtual int lGetSelectAreaY1()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetSelectAreaY1", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetSelectAreaY1());
                return ret;
            }
        }

        /// <summary>
        /// Third coordinate, read in its own call.
        /// </summary>
        public virtual int lGetSelectAreaX2()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetSelectAreaX2", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetSelectAreaX2());
                return ret;
            }
        }

        /// <summary>
        /// Last of the four separate coordinate reads.
        /// </summary>
        public virtual int lGetSelectAreaY2()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetSelectAreaY2", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetSelectAreaY2());
                return ret;
            }
        }

        /// <summary>
        /// barcodeType is an int placed before the path, unlike sGetBarCode, which takes only the
        /// path.
        /// </summary>
        public virtual string sGetBarCodeEx(int barcodeType, string imagePath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetBarCodeEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetBarCodeEx(barcodeType, imagePath));
                return ret;
            }
        }

        /// <summary>
        /// The check runs inside the control, not through System.IO.
        /// </summary>
        public virtual bool bDirIsExist(string dir)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bDirIsExist", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bDirIsExist(dir));
                return ret;
            }
        }

        /// <summary>
        /// Takes a file path and returns the control's text. Base64Decode goes the other way and
        /// takes the file name first.
        /// </summary>
        public virtual string Base64Encode(string strFile)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("Base64Encode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.Base64Encode(strFile));
                return ret;
            }
        }

        /// <summary>
        /// A bool forwarded unchanged; lGetFrameLen and bGetFrame are separate calls.
        /// </summary>
        public virtual void vSetGetFrameSwitch(bool flag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetGetFrameSwitch", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetGetFrameSwitch(flag);
            }
        }

        /// <summary>
        /// Returns the control's int length. It is read separately from bGetFrame, so the two
        /// values come from two round trips.
        /// </summary>
        public virtual int lGetFrameLen()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetFrameLen", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetFrameLen());
                return ret;
            }
        }

        /// <summary>
        /// Both arguments are by reference: after the call, pcData holds the control's string and
        /// plDataLen its int, as written by the control.
        /// </summary>
        public virtual bool bGetFrame(ref string pcData, ref int plDataLen)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bGetFrame", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bGetFrame(ref pcData, ref plDataLen));
                return ret;
            }
        }

        /// <summary>
        /// One short forwarded; void return.
        /// </summary>
        public virtual void vSetCamaraMode(short iCamaraMode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetCamaraMode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetCamaraMode(iCamaraMode);
            }
        }

        /// <summary>
        /// type is a short forwarded unchanged.
        /// </summary>
        public virtual void vSetRecFileType(short type)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetRecFileType", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetRecFileType(type);
            }
        }

        /// <summary>
        /// flag is a short, not a bool.
        /// </summary>
        public virtual void vSetRecTimeFlag(short flag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetRecTimeFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetRecTimeFlag(flag);
            }
        }

        /// <summary>
        /// Reads one corner coordinate of the area set through bSetImageArea, which takes shorts,
        /// while this returns an int.
        /// </summary>
        public virtual int lGetImageAreaX1()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetImageAreaX1", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetImageAreaX1());
                return ret;
            }
        }

        /// <summary>
        /// Second coordinate, read in its own call.
        /// </summary>
        public virtual int lGetImageAreaY1()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetImageAreaY1", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetImageAreaY1());
                return ret;
            }
        }

        /// <summary>
        /// Third coordinate, read in its own call.
        /// </summary>
        public virtual int lGetImageAreaX2()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetImageAreaX2", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetImageAreaX2());
                return ret;
            }
        }

        /// <summary>
        /// Last of the four separate image-area reads.
        /// </summary>
        public virtual int lGetImageAreaY2()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("lGetImageAreaY2", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                int ret = (int)(ocx.lGetImageAreaY2());
                return ret;
            }
        }

        /// <summary>
        /// One bool forwarded; the effect lives only in the control.
        /// </summary>
        public virtual void vSetCheckSerialFlag(bool flag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetCheckSerialFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetCheckSerialFlag(flag);
            }
        }

        /// <summary>
        /// Returns the control's string unchanged.
        /// </summary>
        public virtual string sGetProjectName()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetProjectName", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetProjectName());
                return ret;
            }
        }

        /// <summary>
        /// The path is forwarded as given; nothing here checks its folder or extension.
        /// </summary>
        public virtual bool bStartRec(string aviPath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartRec", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartRec(aviPath));
                return ret;
            }
        }

        /// <summary>
        /// Forwarded even when no recording was started through this wrapper.
        /// </summary>
        public virtual bool bStopRec()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStopRec", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStopRec());
                return ret;
            }
        }

        /// <summary>
        /// usPort is a short; both UI flags are bools, and a string result is returned.
        /// </summary>
        public virtual string sUpLoadImageEx2(string fileName, string serverName, short usPort, string objectName, bool bWaitUI, bool bRetUI)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sUpLoadImageEx2", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sUpLoadImageEx2(fileName, serverName, usPort, objectName, bWaitUI, bRetUI));
                return ret;
            }
        }

        /// <summary>
        /// iGrayBpp is a short following the path and name; bSaveGray is the form without it.
        /// </summary>
        public virtual bool bSaveGrayEx(string grayPath, string grayName, short iGrayBpp)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveGrayEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveGrayEx(grayPath, grayName, iGrayBpp));
                return ret;
            }
        }

        /// <summary>
        /// One short forwarded without a range check.
        /// </summary>
        public virtual void vSetBrightness(short iBrightness)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetBrightness", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetBrightness(iBrightness);
            }
        }

        /// <summary>
        /// One short forwarded without a range check.
        /// </summary>
        public virtual void vSetContrast(short iContrast)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetContrast", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetContrast(iContrast);
            }
        }

        /// <summary>
        /// A bool forwarded unchanged; void return.
        /// </summary>
        public virtual void vSetA3To2A4Flag(bool flag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetA3To2A4Flag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetA3To2A4Flag(flag);
            }
        }

        /// <summary>
        /// Returns the control's string unchanged.
        /// </summary>
        public virtual string sGetDevicesId()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetDevicesId", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetDevicesId());
                return ret;
            }
        }

        /// <summary>
        /// Adds uiFlag to iUploadFileToFtp's arguments. The local filePath comes before ftpPath
        /// here, the reverse of iDownloadFileFromFtp's order.
        /// </summary>
        public virtual short iUploadFileToFtpEx(string host, string port, string userName, string password, string filePath, string ftpPath, string fileName, bool uiFlag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iUploadFileToFtpEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iUploadFileToFtpEx(host, port, userName, password, filePath, ftpPath, fileName, uiFlag));
                return ret;
            }
        }

        /// <summary>
        /// displayFactor is a float forwarded as is; bAddPDFBWPage takes the same arguments.
        /// </summary>
        public virtual bool bAddPDFColorPage(string imagePath, float displayFactor)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bAddPDFColorPage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bAddPDFColorPage(imagePath, displayFactor));
                return ret;
            }
        }

        /// <summary>
        /// Same argument shape as bAddPDFColorPage.
        /// </summary>
        public virtual bool bAddPDFBWPage(string imagePath, float displayFactor)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bAddPDFBWPage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bAddPDFBWPage(imagePath, displayFactor));
                return ret;
            }
        }

        /// <summary>
        /// Returns a short, while AutoScan with the same arguments returns nothing.
        /// </summary>
        public virtual short iAutoScan(short sImageType, string filePath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iAutoScan", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iAutoScan(sImageType, filePath, fileName));
                return ret;
            }
        }

        /// <summary>
        /// Two shorts surround the image path: pixelType comes first and imageType last.
        /// </summary>
        public virtual bool bPrintImage(short pixelType, string imagePath, short imageType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bPrintImage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bPrintImage(pixelType, imagePath, imageType));
                return ret;
            }
        }

        /// <summary>
        /// No arguments; the result is the control's bool.
        /// </summary>
        public virtual bool bPrint()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bPrint", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bPrint());
                return ret;
            }
        }

        /// <summary>
        /// iMulPageFlag is a short, not a bool.
        /// </summary>
        public virtual bool bSaveTIF24Bit(string filePath, string fileName, short iMulPageFlag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveTIF24Bit", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveTIF24Bit(filePath, fileName, iMulPageFlag));
                return ret;
            }
        }

        /// <summary>
        /// Opens a merge that bSaveMergePage, bSaveMergePageImage and bSaveMergeEnd continue. The
        /// wrapper keeps no merge state and does not enforce that order.
        /// </summary>
        public virtual bool bSaveMergeStart(string filePath, string fileName, short fileType, short cols, int colGap, int rowGap)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveMergeStart", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveMergeStart(filePath, fileName, fileType, cols, colGap, rowGap));
                return ret;
            }
        }

        /// <summary>
        /// Adds a page to a merge only as far as the control tracks one; nothing here checks that
        /// bSaveMergeStart ran.
        /// </summary>
        public virtual bool bSaveMergePage()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveMergePage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveMergePage());
                return ret;
            }
        }

        /// <summary>
        /// Forwarded whether or not a merge is open.
        /// </summary>
        public virtual bool bSaveMergeEnd()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveMergeEnd", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveMergeEnd());
                return ret;
            }
        }

        /// <summary>
        /// The mode is a bool. vSetCutEdgeSize supplies sizes in a separate call.
        /// </summary>
        public virtual void vSetCutEdgeMode(bool mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetCutEdgeMode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetCutEdgeMode(mode);
            }
        }

        /// <summary>
        /// Sizes run left, right, top, bottom, the same order as vSetFaceRect.
        /// </summary>
        public virtual void vSetCutEdgeSize(int left, int right, int top, int bottom)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetCutEdgeSize", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetCutEdgeSize(left, right, top, bottom);
            }
        }

        /// <summary>
        /// Takes an image path, whereas bSaveMergePage takes none.
        /// </summary>
        public virtual bool bSaveMergePageImage(string image)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveMergePageImage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveMergePageImage(image));
                return ret;
            }
        }

        /// <summary>
        /// focusValue and autoFlag are forwarded together; bGetFocus reads the values back.
        /// </summary>
        public virtual void vSetFocus(int focusValue, bool autoFlag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetFocus", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetFocus(focusValue, autoFlag);
            }
        }

        /// <summary>
        /// Five by-reference ints, filled as written by the control, in the same order as GetVideo.
        /// </summary>
        public virtual bool bGetFocus(ref int curValue, ref int minValue, ref int maxValue, ref int defaultValue, ref int step)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bGetFocus", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bGetFocus(ref curValue, ref minValue, ref maxValue, ref defaultValue, ref step));
                return ret;
            }
        }

        /// <summary>
        /// hwnd is an int, so an IntPtr handle must be converted by the caller.
        /// </summary>
        public virtual bool bStartPlayRotateEx(int hwnd, short sRotate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlayRotateEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlayRotateEx(hwnd, sRotate));
                return ret;
            }
        }

        /// <summary>
        /// Path then name, forwarded unchanged.
        /// </summary>
        public virtual bool bSaveSplitImage(string filePath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveSplitImage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveSplitImage(filePath, fileName));
                return ret;
            }
        }

        /// <summary>
        /// One short forwarded; void return.
        /// </summary>
        public virtual void vSetVideoDispMode(short mode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetVideoDispMode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetVideoDispMode(mode);
            }
        }

        /// <summary>
        /// Face detection state is not tracked here; bStopFace is a separate forward.
        /// </summary>
        public virtual bool bStartFace()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartFace", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartFace());
                return ret;
            }
        }

        /// <summary>
        /// Forwarded even when no bStartFace was issued through this wrapper.
        /// </summary>
        public virtual bool bStopFace()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStopFace", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStopFace());
                return ret;
            }
        }

        /// <summary>
        /// No arguments and no result; the zoom level lives only in the control.
        /// </summary>
        public virtual void vZoomIn()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vZoomIn", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vZoomIn();
            }
        }

        /// <summary>
        /// Opposite direction of vZoomIn, also without a result.
        /// </summary>
        public virtual void vZoomOut()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vZoomOut", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vZoomOut();
            }
        }

        /// <summary>
        /// Resets zoom inside the control; nothing is returned.
        /// </summary>
        public virtual void vZoomOriginal()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vZoomOriginal", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vZoomOriginal();
            }
        }

        /// <summary>
        /// Setter for the flag that bGetImageDispFlag reads back.
        /// </summary>
        public virtual void vSetImageDispFlag(bool flag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetImageDispFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetImageDispFlag(flag);
            }
        }

        /// <summary>
        /// Path then name; bSaveGrayEx adds a bit depth.
        /// </summary>
        public virtual bool bSaveGray(string grayPath, string grayName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveGray", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveGray(grayPath, grayName));
                return ret;
            }
        }

        /// <summary>
        /// Path then name forwarded unchanged.
        /// </summary>
        public virtual bool bSaveTifJPG(string filePath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveTifJPG", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveTifJPG(filePath, fileName));
                return ret;
            }
        }

        /// <summary>
        /// rotate is a raw short, not normalized here.
        /// </summary>
        public virtual bool bRotateJpgImage(string pathName, short rotate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bRotateJpgImage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bRotateJpgImage(pathName, rotate));
                return ret;
            }
        }

        /// <summary>
        /// The control does the deletion; bDeleteFileForever is a separate method.
        /// </summary>
        public virtual bool bDeleteFile(string pathName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bDeleteFile", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bDeleteFile(pathName));
                return ret;
            }
        }

        /// <summary>
        /// The destination-named parameter comes first, and the values are forwarded in that order,
        /// so callers must not swap source and target.
        /// </summary>
        public virtual bool bCopyFile(string toPath, string fromPath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bCopyFile", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bCopyFile(toPath, fromPath));
                return ret;
            }
        }

        /// <summary>
        /// Destination first, like bCopyFile.
        /// </summary>
        public virtual bool bMoveFile(string toPath, string fromPath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bMoveFile", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bMoveFile(toPath, fromPath));
                return ret;
            }
        }

        /// <summary>
        /// Destination first, like bCopyFile and bMoveFile.
        /// </summary>
        public virtual bool bReNameFile(string toPath, string fromPath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bReNameFile", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bReNameFile(toPath, fromPath));
                return ret;
            }
        }

        /// <summary>
        /// usPort is a short, so ports above 32767 cannot be passed.
        /// </summary>
        public virtual bool bUpLoadImage(string fileName, string serverName, short usPort, string objectName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bUpLoadImage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bUpLoadImage(fileName, serverName, usPort, objectName));
                return ret;
            }
        }

        /// <summary>
        /// One path forwarded; the control's bool is returned.
        /// </summary>
        public virtual bool bDispPath(string path)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bDispPath", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bDispPath(path));
                return ret;
            }
        }

        /// <summary>
        /// Path only; sGetBarCodeEx adds a barcode type.
        /// </summary>
        public virtual string sGetBarCode(string imagePath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetBarCode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetBarCode(imagePath));
                return ret;
            }
        }

        /// <summary>
        /// One short forwarded; vSetResolutionEx adds a device index.
        /// </summary>
        public virtual void vSetResolution(short resolutionType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetResolution", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetResolution(resolutionType);
            }
        }

        /// <summary>
        /// Takes no input; the string comes from the control's current state.
        /// </summary>
        public virtual string sGetBase64()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetBase64", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetBase64());
                return ret;
            }
        }

        /// <summary>
        /// usPort is a short and both UI flags are bools.
        /// </summary>
        public virtual bool bUpLoadImageEx(string fileName, string serverName, short usPort, string objectName, bool bWaitUI, bool bRetUI)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bUpLoadImageEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bUpLoadImageEx(fileName, serverName, usPort, objectName, bWaitUI, bRetUI));
                return ret;
            }
        }

        /// <summary>
        /// One short rotation forwarded unchanged.
        /// </summary>
        public virtual bool bStartPlayRotate(short rotate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlayRotate", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlayRotate(rotate));
                return ret;
            }
        }

        /// <summary>
        /// imageType is a short; sGetImageBase64Ex adds a width and height.
        /// </summary>
        public virtual string sGetImageBase64(short imageType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetImageBase64", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetImageBase64(imageType));
                return ret;
            }
        }

        /// <summary>
        /// Opens a PDF that the page calls and bSavePDFEnd continue. The wrapper holds no PDF state
        /// and does not enforce the order.
        /// </summary>
        public virtual bool bSavePDFStart(string filePath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSavePDFStart", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSavePDFStart(filePath, fileName));
                return ret;
            }
        }

        /// <summary>
        /// Adds a page only as far as the control has a PDF open; nothing here checks
        /// bSavePDFStart.
        /// </summary>
        public virtual bool bSavePDFColorPage()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSavePDFColorPage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSavePDFColorPage());
                return ret;
            }
        }

        /// <summary>
        /// Same as bSavePDFColorPage, with no arguments, for the other page type.
        /// </summary>
        public virtual bool bSavePDFBWPage()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSavePDFBWPage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSavePDFBWPage());
                return ret;
            }
        }

        /// <summary>
        /// Forwarded whether or not a PDF is open.
        /// </summary>
        public virtual bool bSavePDFEnd()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSavePDFEnd", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSavePDFEnd());
                return ret;
            }
        }

        /// <summary>
        /// compressType is a short; vSetVideoCompressTypeEx adds a device index.
        /// </summary>
        public virtual void vSetVideoCompressType(short compressType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetVideoCompressType", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetVideoCompressType(compressType);
            }
        }

        /// <summary>
        /// Same arguments as iAutoScan but returns void, so no result code reaches the caller.
        /// </summary>
        public virtual void AutoScan(short sImageType, string filePath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("AutoScan", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.AutoScan(sImageType, filePath, fileName);
            }
        }

        /// <summary>
        /// The directory is created by the control, not by System.IO.
        /// </summary>
        public virtual bool bCreateDir(string dirPath)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bCreateDir", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bCreateDir(dirPath));
                return ret;
            }
        }

        /// <summary>
        /// A separate operation from bDeleteFile; both just forward the path.
        /// </summary>
        public virtual bool bDeleteFileForever(string pathName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bDeleteFileForever", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bDeleteFileForever(pathName));
                return ret;
            }
        }

        /// <summary>
        /// Takes no input; the string comes from the control's current state.
        /// </summary>
        public virtual string sGetBarCodeOnline()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetBarCodeOnline", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sGetBarCodeOnline());
                return ret;
            }
        }

        /// <summary>
        /// The image path, two shorts and an output path, forwarded in order.
        /// </summary>
        public virtual bool bOCRImage(string imagePathName, short iLanguageType, short iFileType, string filePathName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bOCRImage", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bOCRImage(imagePathName, iLanguageType, iFileType, filePathName));
                return ret;
            }
        }

        /// <summary>
        /// The flag and the time flag are shorts, with the text between them.
        /// </summary>
        public virtual void vSetWaterPrint(short iWaterPrintFlag, string sWaterPrintInfo, short iAddTimeFlag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetWaterPrint", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetWaterPrint(iWaterPrintFlag, sWaterPrintInfo, iAddTimeFlag);
            }
        }

        /// <summary>
        /// One short forwarded without a range check.
        /// </summary>
        public virtual void vSetExposure(short iExposure)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetExposure", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetExposure(iExposure);
            }
        }

        /// <summary>
        /// Path and language in; the control's string is returned unchanged.
        /// </summary>
        public virtual string sOCRImageToString(string imagePathName, short iLanguageType)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sOCRImageToString", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                string ret = (string)(ocx.sOCRImageToString(imagePathName, iLanguageType));
                return ret;
            }
        }

        /// <summary>
        /// The port is a string; compared with iUploadFileToFtpEx, this form has no uiFlag.
        /// </summary>
        public virtual short iUploadFileToFtp(string host, string port, string userName, string password, string filePath, string ftpPath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iUploadFileToFtp", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iUploadFileToFtp(host, port, userName, password, filePath, ftpPath, fileName));
                return ret;
            }
        }

        /// <summary>
        /// fontSize is a short forwarded unchanged.
        /// </summary>
        public virtual void vSetWaterPrintFontSize(short fontSize)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetWaterPrintFontSize", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetWaterPrintFontSize(fontSize);
            }
        }

        /// <summary>
        /// rgb is one packed int passed as is. No conversion from System.Drawing.Color happens
        /// here, unlike BackColor, which uses the OLE color helpers.
        /// </summary>
        public virtual void vSetWaterPrintFontColor(int rgb)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetWaterPrintFontColor", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetWaterPrintFontColor(rgb);
            }
        }

        /// <summary>
        /// x and y are shorts, limited to 32767.
        /// </summary>
        public virtual void vSetWaterPrintPos(short x, short y)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetWaterPrintPos", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetWaterPrintPos(x, y);
            }
        }

        /// <summary>
        /// Forwarded even when playback was never started through this wrapper.
        /// </summary>
        public virtual bool bStopPlay()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStopPlay", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStopPlay());
                return ret;
            }
        }

        /// <summary>
        /// No arguments; the variants with numeric suffixes take a rotation or a window handle.
        /// </summary>
        public virtual bool bStartPlay()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlay", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlay());
                return ret;
            }
        }

        /// <summary>
        /// Forwarded regardless of play state, which the wrapper does not track.
        /// </summary>
        public virtual bool bPausePlay()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bPausePlay", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bPausePlay());
                return ret;
            }
        }

        /// <summary>
        /// Path then name, forwarded unchanged.
        /// </summary>
        public virtual bool bSaveBMP(string filePath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveBMP", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveBMP(filePath, fileName));
                return ret;
            }
        }

        /// <summary>
        /// Path then name; vSetImageQuality sets quality in a separate call.
        /// </summary>
        public virtual bool bSaveJPG(string filePath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveJPG", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveJPG(filePath, fileName));
                return ret;
            }
        }

        /// <summary>
        /// Path then name, forwarded unchanged.
        /// </summary>
        public virtual bool bSavePNG(string filePath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSavePNG", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSavePNG(filePath, fileName));
                return ret;
            }
        }

        /// <summary>
        /// Path then name; bSaveTIFEx adds a multi-page flag.
        /// </summary>
        public virtual bool bSaveTIF(string filePath, string fileName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveTIF", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveTIF(filePath, fileName));
                return ret;
            }
        }

        /// <summary>
        /// No arguments and no result.
        /// </summary>
        public virtual void displayVideoPara()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("displayVideoPara", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.displayVideoPara();
            }
        }

        /// <summary>
        /// The X and Y values are ints; vGetDPI reads them back by reference.
        /// </summary>
        public virtual void vSetDPI(int dPI_X, int dPI_Y)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetDPI", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetDPI(dPI_X, dPI_Y);
            }
        }

        /// <summary>
        /// Four floats forwarded in order; vGetTIFPara returns them by reference.
        /// </summary>
        public virtual void vSetTIFPara(float fRPara, float fGPara, float fBPara, float fWBPara)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetTIFPara", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetTIFPara(fRPara, fGPara, fBPara, fWBPara);
            }
        }

        /// <summary>
        /// Both ints are by reference; after the call they hold what the control wrote.
        /// </summary>
        public virtual void vGetDPI(ref int dPI_X, ref int dPI_Y)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vGetDPI", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vGetDPI(ref dPI_X, ref dPI_Y);
            }
        }

        /// <summary>
        /// Four floats by reference, in the same order as vSetTIFPara.
        /// </summary>
        public virtual void vGetTIFPara(ref float fRPara, ref float fGPara, ref float fBPara, ref float fWBPara)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vGetTIFPara", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vGetTIFPara(ref fRPara, ref fGPara, ref fBPara, ref fWBPara);
            }
        }

        /// <summary>
        /// The short rotation is forwarded unnormalized; iGetRotate reads the value back.
        /// </summary>
        public virtual void vSetRotate(short rotate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetRotate", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetRotate(rotate);
            }
        }

        /// <summary>
        /// Returns the control's short, not a cached value.
        /// </summary>
        public virtual short iGetRotate()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("iGetRotate", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.iGetRotate());
                return ret;
            }
        }

        /// <summary>
        /// Four strings: gray path and name, then TIF path and name.
        /// </summary>
        public virtual bool bSaveGrayAndTIF(string grayPath, string grayName, string tifPath, string tifName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveGrayAndTIF", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveGrayAndTIF(grayPath, grayName, tifPath, tifName));
                return ret;
            }
        }

        /// <summary>
        /// Path then name, forwarded unchanged.
        /// </summary>
        public virtual bool bSaveTifToOCR(string tifPath, string tifName)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveTifToOCR", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveTifToOCR(tifPath, tifName));
                return ret;
            }
        }

        /// <summary>
        /// iMode is a short; the control's bool is returned.
        /// </summary>
        public virtual bool bSetMode(short iMode)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSetMode", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSetMode(iMode));
                return ret;
            }
        }

        /// <summary>
        /// Short corners; the lGetImageArea getters return ints.
        /// </summary>
        public virtual bool bSetImageArea(short iX1, short iY1, short iX2, short iY2)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSetImageArea", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSetImageArea(iX1, iY1, iX2, iY2));
                return ret;
            }
        }

        /// <summary>
        /// One float zoom factor forwarded without a range check.
        /// </summary>
        public virtual bool bSetIamgeXYZoom(float fImageXYZoom)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSetIamgeXYZoom", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSetIamgeXYZoom(fImageXYZoom));
                return ret;
            }
        }

        /// <summary>
        /// A short quality value; sGetImageQuality reads it back from the control.
        /// </summary>
        public virtual void vSetImageQuality(short sImageQuality)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetImageQuality", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetImageQuality(sImageQuality);
            }
        }

        /// <summary>
        /// Despite the s prefix, this returns a short.
        /// </summary>
        public virtual short sGetImageQuality()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("sGetImageQuality", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                short ret = (short)(ocx.sGetImageQuality());
                return ret;
            }
        }

        /// <summary>
        /// hwnd is an int, so an IntPtr handle must be converted by the caller.
        /// </summary>
        public virtual bool bStartPlayEx(int hwnd)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlayEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlayEx(hwnd));
                return ret;
            }
        }

        /// <summary>
        /// iMulPageFlag is a short placed after the path and name.
        /// </summary>
        public virtual bool bSaveTIFEx(string filePath, string fileName, short iMulPageFlag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bSaveTIFEx", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bSaveTIFEx(filePath, fileName, iMulPageFlag));
                return ret;
            }
        }

        /// <summary>
        /// Reads the flag that vSetSkewFlag sets, from the control.
        /// </summary>
        public virtual bool bGetSkewFlag()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bGetSkewFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bGetSkewFlag());
                return ret;
            }
        }

        /// <summary>
        /// A bool forwarded; bGetSkewFlag reads it back.
        /// </summary>
        public virtual void vSetSkewFlag(bool flag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetSkewFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetSkewFlag(flag);
            }
        }

        /// <summary>
        /// Reads the flag that vSetDelHBFlag sets, from the control.
        /// </summary>
        public virtual bool bGetDelHBFlag()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bGetDelHBFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bGetDelHBFlag());
                return ret;
            }
        }

        /// <summary>
        /// A bool forwarded; bGetDelHBFlag reads it back.
        /// </summary>
        public virtual void vSetDelHBFlag(bool bFlag)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetDelHBFlag", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetDelHBFlag(bFlag);
            }
        }

        /// <summary>
        /// One short rotation forwarded unchanged.
        /// </summary>
        public virtual bool bStartPlay2(short sRotate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlay2", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlay2(sRotate));
                return ret;
            }
        }

        /// <summary>
        /// Window-handle form of bStartPlay2; hwnd is an int the caller must convert from an
        /// IntPtr.
        /// </summary>
        public virtual bool bStartPlay2Ex(int hwnd, short sRotate)
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("bStartPlay2Ex", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                bool ret = (bool)(ocx.bStartPlay2Ex(hwnd, sRotate));
                return ret;
            }
        }

        /// <summary>
        /// No arguments and no result.
        /// </summary>
        public virtual void vSetCapturePin()
        {
            if (ocx == null)
            {
                throw new InvalidActiveXStateException("vSetCapturePin", ActiveXInvokeKind.MethodInvoke);
            }
            else
            {
                ocx.vSetCapturePin();
            }
        }

        /// <summary>
        /// AxHost calls this while bringing the control up, after AttachInterfaces, and the order
        /// matters because ocx is the event source. Any failure is absorbed, so the control still
        /// works for method calls but raises no events.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                // The multicaster gets this wrapper so it has a reference back to the Raise
                // methods.
                eventMulticaster = new AxDoccameraOcxEventMulticaster(this);
                // Connects the sink to ocx for the events interface. If this throws, for example
                // because ocx is null, cookie stays null and no events arrive.
                cookie = new AxHost.ConnectionPointCookie(ocx, eventMulticaster, typeof(DOCCAMERAOCXLib._DDoccameraOcxEvents));
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// AxHost calls this during teardown. It only disconnects; ocx and the sink fields are left
        /// as they are.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                // If CreateSink never set cookie, the resulting exception is caught here too, so
                // teardown continues.
                cookie.Disconnect();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// AxHost calls this once the underlying object exists; it is the only place ocx is
        /// assigned.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                // The cast throws InvalidCastException if the object lacks this interface. The
                // catch then leaves ocx null, so every later method throws
                // InvalidActiveXStateException.
                ocx = (DOCCAMERAOCXLib._DDoccameraOcx)this.GetOcx();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// With no subscribers, the notification is dropped. The sender passed on is whatever the
        /// caller supplies, not necessarily this control.
        /// </summary>
        internal void RaiseOnShowLiveActionTipMessage(object sender, _DDoccameraOcxEvents_ShowLiveActionTipMessageEvent e)
        {
            if (ShowLiveActionTipMessage != null) ShowLiveActionTipMessage(sender, e);
        }


        /// <summary>
        /// Forwards to InitFaceMatchEvent subscribers only when at least one is attached.
        /// </summary>
        internal void RaiseOnInitFaceMatchEvent(object sender, _DDoccameraOcxEvents_InitFaceMatchEventEvent e)
        {
            if (InitFaceMatchEvent != null) InitFaceMatchEvent(sender, e);
        }


        /// <summary>
        /// Forwards to InitLivingBodyEvent subscribers; with none attached, the call does nothing.
        /// </summary>
        internal void RaiseOnInitLivingBodyEvent(object sender, _DDoccameraOcxEvents_InitLivingBodyEventEvent e)
        {
            if (InitLivingBodyEvent != null) InitLivingBodyEvent(sender, e);
        }

    }
}
