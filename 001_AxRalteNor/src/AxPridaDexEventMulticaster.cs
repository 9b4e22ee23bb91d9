using System;
using System.Runtime.InteropServices;


namespace AxRalteNor {
    
    [ClassInterface(ClassInterfaceType.None)]
    public class AxPridaDexEventMulticaster : RalteNor._DSKTftpEvents {
        
        private AxPridaDex parent;
        
        public AxPridaDexEventMulticaster(AxPridaDex parent) {
            this.parent = parent;
        }
        
        public virtual void TftpCompleted() {
            this.parent.RaiseOnTftpCompleted(parent, new EventArgs());
        }
        
        public virtual void TftpQueryCompleted(short nAction, string strHost, string strRemoteFile, string strLocalFile, int lStatus, short nMode, int lSize, int lTime) {
            this.parent.RaiseOnTftpQueryCompleted(parent, new _DSKTftpEvents_TftpQueryCompletedEvent(nAction, strHost, strRemoteFile, strLocalFile, lStatus, nMode, lSize, lTime));
        }
        
        public virtual void TftpProgress(short nPercentComplete, int nBytesTransferred) {
            this.parent.RaiseOnTftpProgress(parent, new _DSKTftpEvents_TftpProgressEvent(nPercentComplete, nBytesTransferred));
        }
        
        public virtual void TftpRetransmit(short nOpCode, int lBlockIndex, int lBlockSize) {
            this.parent.RaiseOnTftpRetransmit(parent, new _DSKTftpEvents_TftpRetransmitEvent(nOpCode, lBlockIndex, lBlockSize));
        }
    }
}
