''' <summary>
''' Drives a TFTP COM control from a window. Form1_Load creates the control and fills the operation
''' list, and the Run button dispatches on the chosen item's ID to a get, put, status query, reset
''' or settings reset. Outcomes arrive in two ways: Get and Put log their nonzero return codes
''' directly, while progress, retransmit and completion events from the control update the progress
''' bar and the shared list-box log. LogTransfer gives the status query and the completion event one
''' line layout. Form1_Load must have set Tftp before any click.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' The TFTP control, found by its ProgId: the registered COM control, or a stand-in beside the program.
    ''' </summary>
    Private WithEvents Tftp As RalteNor.PridaDex

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' CreateObject resolves the ProgId at run time and throws if nothing is registered under
        ' it; assigning the WithEvents field is what connects the Handles clauses below.
        Tftp = CreateObject("RalteNor.PridaDex")
        ' Each item's ID is the value btnRun_Click switches on, so these numbers and the Case
        ' labels must stay in step.
        cboOperation.Items.Add(New ComboItem(1, "Get"))
        cboOperation.Items.Add(New ComboItem(2, "Put"))
        cboOperation.Items.Add(New ComboItem(3, "Status"))
        cboOperation.Items.Add(New ComboItem(4, "Reset"))
        cboOperation.Items.Add(New ComboItem(5, "Reset settings"))
        ' Preselecting Get ensures SelectedItem is set before the first click.
        cboOperation.SelectedIndex = 0
    End Sub

    Private Sub btnRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRun.Click
        Dim result As Integer
        ' Cleared so that a run failing before any progress event does not keep the previous run's
        ' bar.
        prgProgress.Value = 0
        Select Case CType(cboOperation.SelectedItem, ComboItem).ID
            Case 1
                result = Tftp.Get(txtHost.Text, txtRemoteFile.Text, txtLocalFile.Text)
                ' A successful transfer is reported by the control's events, so only failures are
                ' logged here.
                If result <> 0 Then Log("Get returned " & result)
            Case 2
                result = Tftp.Put(txtHost.Text, txtRemoteFile.Text, txtLocalFile.Text)
                If result <> 0 Then Log("Put returned " & result)
            Case 3
                ' Declared as Object so that TftpGetStatus can fill them with the last transfer's
                ' fields; a zero return means there was one.
                Dim action, host, remoteFile, localFile, status, mode, size, time As Object
                If Tftp.TftpGetStatus(action, host, remoteFile, localFile, status, mode, size, time) = 0 Then
                    LogTransfer("Status", action, host, remoteFile, localFile, status, mode, size, time)
                Else
                    Log("Status: no transfer since the start or the last reset")
                End If
            Case 4
                Tftp.TftpReset()
            Case 5
                Tftp.ResetTftpSettings()
        End Select
    End Sub

    Private Sub Tftp_TftpQueryCompleted(ByVal nAction As Short, ByVal strHost As String, ByVal strRemoteFile As String, ByVal strLocalFile As String, ByVal lStatus As Integer, ByVal nMode As Short, ByVal lSize As Integer, ByVal lTime As Integer) Handles Tftp.TftpQueryCompleted
        LogTransfer("Transfer", nAction, strHost, strRemoteFile, strLocalFile, lStatus, nMode, lSize, lTime)
    End Sub

    Private Sub Tftp_TftpProgress(ByVal nPercentComplete As Short, ByVal nBytesTransferred As Integer) Handles Tftp.TftpProgress
        ' The percentage goes straight into the bar, so it must stay within the bar's
        ' Minimum–Maximum range or the assignment throws.
        prgProgress.Value = nPercentComplete
        ' The events fire while the click handler is still inside the transfer call, so the bar is
        ' repainted at once instead of waiting for the message loop.
        prgProgress.Refresh()
    End Sub

    Private Sub Tftp_TftpRetransmit(ByVal nOpCode As Short, ByVal lBlockIndex As Integer, ByVal lBlockSize As Integer) Handles Tftp.TftpRetransmit
        Log(String.Format("Retransmit: opcode {0}, block {1}, size {2}", nOpCode, lBlockIndex, lBlockSize))
    End Sub

    Private Sub Tftp_TftpCompleted() Handles Tftp.TftpCompleted
        Log("Completed")
    End Sub

    Private Sub LogTransfer(ByVal title As String, ByVal action As Object, ByVal host As Object, ByVal remoteFile As Object, ByVal localFile As Object, ByVal status As Object, ByVal mode As Object, ByVal size As Object, ByVal time As Object)
        Log(String.Format("{0}: action {1}, host {2}, remote file {3}, local file {4}, status {5}, mode {6}, size {7}, time {8} ms", title, action, host, remoteFile, localFile, status, mode, size, time))
    End Sub

    Private Sub Log(ByVal text As String)
        lstLog.Items.Add(text)
        ' Scrolls so the newest line stays visible.
        lstLog.TopIndex = lstLog.Items.Count - 1
    End Sub

End Class
