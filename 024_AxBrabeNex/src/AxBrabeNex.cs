namespace AxBrabeNex
{
    using System;
    using System.ComponentModel;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    /// <summary>
    /// Represents the ActiveX control container for the AxEvbeMex control.
    /// </summary>
    [System.Windows.Forms.AxHost.ClsidAttribute("{61dfd765-70df-4465-a951-e2dd3db8b8a6}")]
    [System.ComponentModel.DesignTimeVisible(true)]
    public class AxEvbeMex : System.Windows.Forms.AxHost
    {
        /// <summary>
        /// This stays null until AttachInterfaces casts the created control, and each method checks
        /// it before calling through.
        /// </summary>
        private BrabeNex._DEvbeMex ocx = null;
        private AxEvbeMexEventMulticaster eventMulticaster;
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// Produces fully initialized instances of the <see cref='AxBrabeNex.AxEvbeMex'/> class.
        /// </summary>
        public AxEvbeMex() : 
                base("61dfd765-70df-4465-a951-e2dd3db8b8a6")
        {
        }
        
        /// <summary>
        /// Calls the underlying COM object
        /// (BrabeNex._DEvbeMex.CheckKeyInfo)
        /// </summary>
        public virtual int CheckKeyInfo()
        {
            // Calling before the control is created fails here with the method's name, rather than
            // as a null dereference inside the call.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CheckKeyInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = ocx.CheckKeyInfo();
            return retVal;
        }
        
        /// <summary>
        /// Calls the underlying COM object
        /// (BrabeNex._DEvbeMex.GetKeyCount)
        /// </summary>
        public virtual int GetKeyCount(int iIndex)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetKeyCount", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // iIndex is passed through unchecked; any range limit is up to the control.
            int retVal = ocx.GetKeyCount(iIndex);
            return retVal;
        }
        
        /// <summary>
        /// Calls the underlying COM object
        /// (BrabeNex._DEvbeMex.GetSerialNumber)
        /// </summary>
        public virtual string GetSerialNumber(int iIndex)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSerialNumber", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = ocx.GetSerialNumber(iIndex);
            return retVal;
        }
        
        /// <summary>
        /// Calls the underlying COM object
        /// (BrabeNex._DEvbeMex.GetKeySouthApplication)
        /// </summary>
        public virtual string GetKeySouthApplication(int iIndex)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetKeySouthApplication", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string retVal = ocx.GetKeySouthApplication(iIndex);
            return retVal;
        }
        
        /// <summary>
        /// Calls the underlying COM object
        /// (BrabeNex._DEvbeMex.WriteSouthApplication)
        /// </summary>
        public virtual int WriteSouthApplication(int iIndex, string strApplocation)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WriteSouthApplication", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The text and the integer result pass through unchanged; only the control defines
            // what the result means.
            int retVal = ocx.WriteSouthApplication(iIndex, strApplocation);
            return retVal;
        }
        
        /// <summary>
        /// Called after the control has been created.
        /// </summary>
        protected override void CreateSink()
        {
            try {
                this.eventMulticaster = new AxEvbeMexEventMulticaster(this);
                // This connects the multicaster to the control's event source. If connecting
                // fails, the exception is swallowed and the methods still work, but no events
                // arrive.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(BrabeNex._DEvbeMexEvents));
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Called when the control is to release resources for the underlying control.
        /// </summary>
        protected override void DetachSink()
        {
            try {
                // If CreateSink failed, cookie is still null; the resulting exception is swallowed
                // here too, so releasing never throws.
                this.cookie.Disconnect();
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Called by the control when the underlying control is created.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try {
                // The cast runs only once the control exists. Any failure is swallowed and leaves
                // ocx null, so every method then throws InvalidActiveXStateException instead of
                // calling into the control.
                this.ocx = ((BrabeNex._DEvbeMex)(this.GetOcx()));
            }
            catch (System.Exception) {
            }
        }
    }

    /// <summary>
    ///Event multicaster for AxEvbeMex.
    ///</summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxEvbeMexEventMulticaster : BrabeNex._DEvbeMexEvents
    {
        private AxEvbeMex parent;
        
        /// <summary>
        /// Constructor for <see cref='AxBrabeNex.AxEvbeMexEventMulticaster'/> class.
        /// </summary>
        public AxEvbeMexEventMulticaster(AxEvbeMex parent)
        {
            // This keeps the hosting control this multicaster was created for.
            this.parent = parent;
        }
    }
}
