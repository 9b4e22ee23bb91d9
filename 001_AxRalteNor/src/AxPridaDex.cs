/*
 * Hosts the TFTP ActiveX control on a Windows Forms surface. AxHost calls AttachInterfaces to
 * store the control's interface in ocx, and CreateSink to connect an AxPridaDexEventMulticaster to
 * the control's _DSKTftpEvents connection point. Each public method forwards through Control, so
 * calls work only once ocx is set. Events come back from the multicaster through the internal
 * RaiseOn methods and go out as this class's public events. The event classes below carry each
 * event's values as public fields.
 */
using System;
using System.Runtime.InteropServices;


namespace AxRalteNor {
    
    /// <summary>
    /// Windows Forms host of the control: forwards the methods to it and raises its events,
    /// which reach this class through AxPridaDexEventMulticaster.
    /// </summary>
    [System.Windows.Forms.AxHost.ClsidAttribute("{18182c7b-7ddc-4a9b-ac65-2162ba3bde82}")]
    public class AxPridaDex : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// Holds the control's interface. It stays null until AttachInterfaces succeeds, and
        /// Control checks it before every forwarded call.
        /// </summary>
        private RalteNor._DSKTftp ocx;
        
        private AxPridaDexEventMulticaster eventMulticaster;
        
        /// <summary>
        /// Holds the connection made in CreateSink so that DetachSink can disconnect the
        /// multicaster. If CreateSink failed, this stays null, and the exception that Disconnect
        /// then raises is swallowed.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;
        
        /// <summary>
        /// The CLSID string matches the ClsidAttribute. AxHost creates the control from it.
        /// </summary>
        public AxPridaDex() : 
                base("18182c7b-7ddc-4a9b-ac65-2162ba3bde82") {
        }
        
        /// <summary>
        /// The control's completion event carries no values, so a plain EventHandler serves. The
        /// test shows the host itself arrives as sender.
        /// </summary>
        public event System.EventHandler TftpCompleted;
        
        public event _DSKTftpEvents_TftpQueryCompletedEventHandler TftpQueryCompleted;
        
        public event _DSKTftpEvents_TftpProgressEventHandler TftpProgress;
        
        public event _DSKTftpEvents_TftpRetransmitEventHandler TftpRetransmit;
        
        public virtual int Get(string strHost, string strRemoteFile, string strLocalFile) {
            return this.Control("Get").Get(strHost, strRemoteFile, strLocalFile);
        }
        
        public virtual int Put(string strHost, string strRemoteFile, string strLocalFile) {
            return this.Control("Put").Put(strHost, strRemoteFile, strLocalFile);
        }
        
        public virtual void ResetTftpSettings() {
            this.Control("ResetTftpSettings").ResetTftpSettings();
        }
        
        /// <summary>
        /// The control fills the ref object parameters as variants. Passing each one on by ref lets
        /// the caller see what the control wrote.
        /// </summary>
        public virtual int TftpGetStatus(ref object pvarAction, ref object pvarHost, ref object pvarRemoteFile, ref object pvarLocalFile, ref object pvarStatus, ref object pvarMode, ref object pvarSize, ref object pvarTime) {
            return this.Control("TftpGetStatus").TftpGetStatus(ref pvarAction, ref pvarHost, ref pvarRemoteFile, ref pvarLocalFile, ref pvarStatus, ref pvarMode, ref pvarSize, ref pvarTime);
        }
        
        public virtual void TftpReset() {
            this.Control("TftpReset").TftpReset();
        }
        
        /// <summary>
        /// The method name is used only in the exception, which reports a method call made while no
        /// control is attached.
        /// </summary>
        private RalteNor._DSKTftp Control(string method) {
            if (this.ocx == null) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(method, System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx;
        }
        
        /// <summary>
        /// Advises the multicaster on ocx's connection point for _DSKTftpEvents. Any failure is
        /// swallowed, so creation goes on and the events simply never fire.
        /// </summary>
        protected override void CreateSink() {
            try {
                this.eventMulticaster = new AxPridaDexEventMulticaster(this);
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(RalteNor._DSKTftpEvents));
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
        
        /// <summary>
        /// GetOcx returns the created control. A failed cast leaves ocx null, so the error surfaces
        /// later from Control, at the first method call.
        /// </summary>
        protected override void AttachInterfaces() {
            try {
                this.ocx = (RalteNor._DSKTftp)this.GetOcx();
            }
            catch (System.Exception) {
            }
        }
        
        /// <summary>
        /// Called by the multicaster for each control event. The null check skips raising when no
        /// handler is attached.
        /// </summary>
        internal void RaiseOnTftpCompleted(object sender, System.EventArgs e) {
            if (this.TftpCompleted != null) {
                this.TftpCompleted(sender, e);
            }
        }
        
        internal void RaiseOnTftpQueryCompleted(object sender, _DSKTftpEvents_TftpQueryCompletedEvent e) {
            if (this.TftpQueryCompleted != null) {
                this.TftpQueryCompleted(sender, e);
            }
        }
        
        internal void RaiseOnTftpProgress(object sender, _DSKTftpEvents_TftpProgressEvent e) {
            if (this.TftpProgress != null) {
                this.TftpProgress(sender, e);
            }
        }
        
        internal void RaiseOnTftpRetransmit(object sender, _DSKTftpEvents_TftpRetransmitEvent e) {
            if (this.TftpRetransmit != null) {
                this.TftpRetransmit(sender, e);
            }
        }
    }
    
    public delegate void _DSKTftpEvents_TftpQueryCompletedEventHandler(object sender, _DSKTftpEvents_TftpQueryCompletedEvent e);
    
    /// <summary>
    /// A plain class rather than an EventArgs. Its fields follow the order of the control's event
    /// parameters, as the test's expected list shows.
    /// </summary>
    public class _DSKTftpEvents_TftpQueryCompletedEvent {
        
        public short nAction;
        
        public string strHost;
        
        public string strRemoteFile;
        
        public string strLocalFile;
        
        public int lStatus;
        
        public short nMode;
        
        public int lSize;
        
        public int lTime;
        
        /// <summary>
        /// Copies each argument to the field of the same name.
        /// </summary>
        public _DSKTftpEvents_TftpQueryCompletedEvent(short nAction, string strHost, string strRemoteFile, string strLocalFile, int lStatus, short nMode, int lSize, int lTime) {
            this.nAction = nAction;
            this.strHost = strHost;
            this.strRemoteFile = strRemoteFile;
            this.strLocalFile = strLocalFile;
            this.lStatus = lStatus;
            this.nMode = nMode;
            this.lSize = lSize;
            this.lTime = lTime;
        }
    }
    
    public delegate void _DSKTftpEvents_TftpProgressEventHandler(object sender, _DSKTftpEvents_TftpProgressEvent e);
    
    /// <summary>
    /// Carries the control's progress values: the percent done and the bytes moved so far.
    /// </summary>
    public class _DSKTftpEvents_TftpProgressEvent {
        
        public short nPercentComplete;
        
        public int nBytesTransferred;
        
        public _DSKTftpEvents_TftpProgressEvent(short nPercentComplete, int nBytesTransferred) {
            this.nPercentComplete = nPercentComplete;
            this.nBytesTransferred = nBytesTransferred;
        }
    }
    
    public delegate void _DSKTftpEvents_TftpRetransmitEventHandler(object sender, _DSKTftpEvents_TftpRetransmitEvent e);
    
    /// <summary>
    /// Carries the values of a resend: the packet's opcode, its block index and its size.
    /// </summary>
    public class _DSKTftpEvents_TftpRetransmitEvent {
        
        public short nOpCode;
        
        public int lBlockIndex;
        
        public int lBlockSize;
        
        public _DSKTftpEvents_TftpRetransmitEvent(short nOpCode, int lBlockIndex, int lBlockSize) {
            this.nOpCode = nOpCode;
            this.lBlockIndex = lBlockIndex;
            this.lBlockSize = lBlockSize;
        }
    }
}
