/*
 * Hosts a COM ActiveX control, identified by a fixed CLSID, as a Windows Forms control so its
 * printing methods can be called from managed code. AxHost calls AttachInterfaces to fetch the
 * control's interface into ocx, then CreateSink to connect an event sink, and DetachSink to
 * disconnect it. Each public method forwards to ocx and throws InvalidActiveXStateException while
 * ocx is still null.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace AxGalreNia {
    [System.Windows.Forms.AxHost.ClsidAttribute("{c0509852-dc72-4620-a975-0ccd0a851142}")]
    [System.ComponentModel.DesignTimeVisibleAttribute(true)]
    public class AxPrinting : System.Windows.Forms.AxHost {
        /// <summary>
        /// Set only by AttachInterfaces; it stays null until the control exists, which is what the
        /// public methods check.
        /// </summary>
        private GalreNia._Printing ocx;
        private AxPrintingEventMulticaster eventMulticaster;
        /// <summary>
        /// Created in CreateSink and used by DetachSink to disconnect the same connection.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        public AxPrinting() : 
                base("c0509852-dc72-4620-a975-0ccd0a851142") {
        }
        /// <summary>
        /// The argument is passed by ref to the COM call, so any value the control writes back
        /// reaches the caller.
        /// </summary>
        public virtual object PrintIt(ref object txt) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PrintIt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PrintIt(ref txt);
        }
        public virtual object PrinterName(ref object txt) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PrinterName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PrinterName(ref txt);
        }
        public virtual object PrinterList() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PrinterList", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.PrinterList();
        }
        public virtual object Test() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Test", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Test();
        }
        protected override void CreateSink() {
            try {
                this.eventMulticaster = new AxPrintingEventMulticaster(this);
                // If connecting throws, the catch leaves cookie unset and the sink receives
                // nothing.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(GalreNia.__Printing));
            }
            catch (System.Exception) {
            }
        }
        protected override void DetachSink() {
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception) {
            }
        }
        protected override void AttachInterfaces() {
            try {
                // A failed cast leaves ocx null, so later calls throw
                // InvalidActiveXStateException.
                this.ocx = ((GalreNia._Printing)(this.GetOcx()));
            }
            catch (System.Exception) {
            }
        }
    }
    public class AxPrintingEventMulticaster : GalreNia.__Printing {
        private AxPrinting parent;
        public AxPrintingEventMulticaster(AxPrinting parent) {
            this.parent = parent;
        }
    }
}
