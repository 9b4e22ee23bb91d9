using System;
using System.Runtime.InteropServices;


namespace AxRalteNor {
    using System.Runtime.InteropServices;
    
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxPridaDexEventMulticaster : RalteNor._DSKTftpEvents {
        
        private AxPridaDex parent;
        
        public AxPridaDexEventMulticaster(AxPridaDex parent) {
            this.parent = parent;
        }
        
        public virtual void TftpCompleted() {
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnTftpCompleted(parent, e);
        }
        
        public virtual void TftpQueryCompleted(short nAction, string strHost, string strRemoteFile, string strLocalFile, int lStatus, short nMode, int lSize, int lTime) {
            _DSKTftpEvents_TftpQueryCompletedEvent e = new _DSKTftpEvents_TftpQueryCompletedEvent(nAction, strHost, strRemoteFile, strLocalFile, lStatus, nMode, lSize, lTime);
            this.parent.RaiseOnTftpQueryCompleted(parent, e);
        }
        
        public virtual void TftpProgress(short nPercentComplete, int nBytesTransferred) {
            _DSKTftpEvents_TftpProgressEvent e = new _DSKTftpEvents_TftpProgressEvent(nPercentComplete, nBytesTransferred);
            this.parent.RaiseOnTftpProgress(parent, e);
        }
        
        public virtual void TftpRetransmit(short nOpCode, int lBlockIndex, int lBlockSize) {
            _DSKTftpEvents_TftpRetransmitEvent e = new _DSKTftpEvents_TftpRetransmitEvent(nOpCode, lBlockIndex, lBlockSize);
            this.parent.RaiseOnTftpRetransmit(parent, e);
        }
    }
}
