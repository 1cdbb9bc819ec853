#pragma warning disable 1591

namespace AxWidControlLib {
    
    
    /// <summary>
    /// AxHost class for AxWidControl
    /// </summary>
    [System.Windows.Forms.AxHost.ClsidAttribute("{6d2088b7-1b97-4960-9535-5115614f29e0}")]
    [System.ComponentModel.DesignTimeVisibleAttribute(true)]
    public class AxWidControl : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// The control's dispatch interface, null until AttachInterfaces succeeds; every wrapper
        /// method checks it before calling through.
        /// </summary>
        private WidControlLib._DWidControl ocx;
        
        /// <summary>
        /// Receives the control's events; it is created in CreateSink and handed to the connection
        /// point.
        /// </summary>
        private AxWidControlEventMulticaster eventMulticaster;
        
        /// <summary>
        /// Holds the event connection made in CreateSink so that DetachSink can disconnect it; it
        /// stays null if CreateSink failed before assigning it.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// Passes the class ID string, the same one as in the Clsid attribute, to AxHost, which
        /// uses it to create the COM control instance.
        /// </summary>
        public AxWidControl() : 
                base("6d2088b7-1b97-4960-9535-5115614f29e0") {
            // Registers AboutBox with AxHost, so an About box request from the host reaches the
            // control's own AboutBox method.
            this.SetAboutBoxDelegate(new AboutBoxDelegate(this.AboutBox));
        }
        
        public virtual void AboutBox() {
            // ocx is null before the control is created or when the cast in AttachInterfaces
            // failed; the exception names the member and marks it as a method call.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AboutBox", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AboutBox();
        }
        
        /// <summary>
        /// Returns the control's integer result as is; this wrapper gives the value no meaning of
        /// its own.
        /// </summary>
        public virtual int CardAuthenticate() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CardAuthenticate", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.CardAuthenticate();
            return returnValue;
        }
        
        /// <summary>
        /// iPort is passed through without a range check, and the returned int comes straight from
        /// the control.
        /// </summary>
        public virtual int InitDevComm(int iPort) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("InitDevComm", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.InitDevComm(iPort);
            return returnValue;
        }
        
        /// <summary>
        /// Takes no port argument, unlike InitDevComm and ReadCard.
        /// </summary>
        public virtual int CloseDevComm() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CloseDevComm", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.CloseDevComm();
            return returnValue;
        }
        
        /// <summary>
        /// Both arguments go to the control unchanged; cPhotoPath is not checked for null or empty
        /// before the call.
        /// </summary>
        public virtual int ReadCard(int iPort, string cPhotoPath) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReadCard", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.ReadCard(iPort, cPhotoPath);
            return returnValue;
        }
        
        /// <summary>
        /// String getters such as this one return exactly what the COM call yields, so a null or
        /// empty result reaches the caller unchanged.
        /// </summary>
        public virtual string GetName() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetName();
            return returnValue;
        }
        
        public virtual string GetSex() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSex", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetSex();
            return returnValue;
        }
        
        /// <summary>
        /// Integer counterpart of GetSex; the two are separate COM calls, and nothing here relates
        /// one value to the other.
        /// </summary>
        public virtual int GetSexN() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSexN", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.GetSexN();
            return returnValue;
        }
        
        public virtual string GetFolk() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetFolk", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetFolk();
            return returnValue;
        }
        
        /// <summary>
        /// Integer counterpart of GetFolk, fetched by its own COM call; the two results are not
        /// compared or combined here.
        /// </summary>
        public virtual int GetFolkN() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetFolkN", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.GetFolkN();
            return returnValue;
        }
        
        public virtual string GetCode() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetCode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetCode();
            return returnValue;
        }
        
        /// <summary>
        /// GetBirthDate and the three getters after it are each a separate COM call; no date
        /// parsing or combining of year, month and day happens in this class.
        /// </summary>
        public virtual string GetBirthDate() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetBirthDate", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetBirthDate();
            return returnValue;
        }
        
        public virtual string GetBirthYear() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetBirthYear", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetBirthYear();
            return returnValue;
        }
        
        public virtual string GetBirthMonth() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetBirthMonth", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetBirthMonth();
            return returnValue;
        }
        
        public virtual string GetBirthDay() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetBirthDay", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetBirthDay();
            return returnValue;
        }
        
        public virtual string GetAddress() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetAddress", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetAddress();
            return returnValue;
        }
        
        public virtual string GetAgency() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetAgency", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetAgency();
            return returnValue;
        }
        
        public virtual string GetValid() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetValid();
            return returnValue;
        }
        
        /// <summary>
        /// Returns the control's integer result; GetNewAddress below is a separate call and is not
        /// invoked from here.
        /// </summary>
        public virtual int ReadNewAppMsgInfo() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReadNewAppMsgInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.ReadNewAppMsgInfo();
            return returnValue;
        }
        
        /// <summary>
        /// iIndex goes to the control without bounds checks, so any out-of-range handling happens
        /// in the control.
        /// </summary>
        public virtual string GetNewAddress(int iIndex) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetNewAddress", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetNewAddress(iIndex);
            return returnValue;
        }
        
        /// <summary>
        /// The value comes back as a string exactly as the COM method returns it; no decoding or
        /// conversion to bytes is done here.
        /// </summary>
        public virtual string GetPhotobuf() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetPhotobuf", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetPhotobuf();
            return returnValue;
        }
        
        public virtual string GetSAMID() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSAMID", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetSAMID();
            return returnValue;
        }
        
        public virtual string GetIDCardSN() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetIDCardSN", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetIDCardSN();
            return returnValue;
        }
        
        /// <summary>
        /// iPrintType is forwarded unchecked, and the int result comes straight from the control.
        /// </summary>
        public virtual int PrintCard(int iPrintType) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PrintCard", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.PrintCard(iPrintType);
            return returnValue;
        }
        
        /// <summary>
        /// Returned as a string without conversion, like the other buffer getters in this class.
        /// </summary>
        public virtual string GetFPData() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetFPData", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetFPData();
            return returnValue;
        }
        
        public virtual string GetJPGPhotoBuf() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetJPGPhotoBuf", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetJPGPhotoBuf();
            return returnValue;
        }
        
        /// <summary>
        /// GetValidBegin and GetValidEnd are separate calls from GetValid; each returns the
        /// control's string unchanged.
        /// </summary>
        public virtual string GetValidBegin() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidBegin", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetValidBegin();
            return returnValue;
        }
        
        public virtual string GetValidEnd() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetValidEnd", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetValidEnd();
            return returnValue;
        }
        
        /// <summary>
        /// AxHost calls this once the control exists, so that events can flow to .NET code.
        /// </summary>
        protected override void CreateSink() {
            try {
                // The multicaster is created first because the connection point needs it as the
                // sink object.
                this.eventMulticaster = new AxWidControlEventMulticaster(this);
                // Connects the sink to the _DWidControlEvents connection point of ocx; if this
                // throws, the empty catch leaves the control running with no event connection.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(WidControlLib._DWidControlEvents));
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// AxHost calls this to undo CreateSink before the control is released.
        /// </summary>
        protected override void DetachSink() {
            try {
                // If CreateSink failed and cookie is still null, the resulting exception is
                // swallowed by the catch below.
                this.cookie.Disconnect();
            }
            catch (System.Exception ) {
            }
        }
        
        /// <summary>
        /// AxHost calls this after creating the COM object and before CreateSink, so ocx is set by
        /// the time CreateSink passes it to the connection point.
        /// </summary>
        protected override void AttachInterfaces() {
            try {
                // GetOcx returns the created COM object, and the cast to _DWidControl yields ocx;
                // a failed cast is swallowed, leaving ocx null, so every wrapper method then
                // throws InvalidActiveXStateException.
                this.ocx = ((WidControlLib._DWidControl)(this.GetOcx()));
            }
            catch (System.Exception ) {
            }
        }
    }
    
    /// <summary>
    ///Summary description for _DWidControlEvents.
    ///</summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxWidControlEventMulticaster : WidControlLib._DWidControlEvents {
        
        /// <summary>
        /// Back reference to the hosting AxWidControl, set once by the constructor.
        /// </summary>
        private AxWidControl parent;
        
        /// <summary>
        /// CreateSink passes the owning control here, creating one multicaster for each sink
        /// connection it makes.
        /// </summary>
        public AxWidControlEventMulticaster(AxWidControl parent) {
            this.parent = parent;
        }
    }
}
