''' <summary>
''' Runs the program's window against tftpd-hpa, started on 127.0.0.1:69 for a folder of the test's own.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets a fresh random folder as the server root, plus an empty temp file
    ''' used as the local file in every run.
    ''' </summary>
    Private ReadOnly served As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly local As String = Path.GetTempFileName()
    Private ReadOnly server As Process
    Private ReadOnly window As New TftpDemo.Form1()

    Public Sub New()
        Directory.CreateDirectory(served)
        ' -L keeps tftpd in the foreground, so Kill stops the server itself; -c allows creating
        ' files, which Put needs; -s makes served the root, so remote names are relative.
        server = Process.Start("in.tftpd", "-L -a 127.0.0.1:69 -c -s -u root " & served)
        ' Crude wait for the server to bind its port before the first request.
        Threading.Thread.Sleep(500)
        window.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        window.Close()
        ' A test may already have killed the server; waiting for exit releases the folder before
        ' deletion.
        If Not server.HasExited Then server.Kill()
        server.WaitForExit()
        Directory.Delete(served, True)
        File.Delete(local)
    End Sub

    ''' <summary>
    ''' Fills the fields, chooses the operation by its ID and clicks the button; returns the log.
    ''' </summary>
    Private Function Run(ByVal operation As Integer, Optional ByVal remoteFile As String = "") As String()
        ' Controls(name) finds direct children of the form only, so these controls must not sit
        ' inside containers.
        window.Controls("txtHost").Text = "127.0.0.1"
        window.Controls("txtRemoteFile").Text = remoteFile
        window.Controls("txtLocalFile").Text = local
        Dim combo As ComboBox = window.Controls("cboOperation")
        combo.SelectedItem = combo.Items.Cast(Of TftpDemo.ComboItem)().First(Function(item) item.ID = operation)
        CType(window.Controls("btnRun"), Button).PerformClick()
        ' The log is never cleared, so it holds every earlier run of the same test; callers use
        ' Contains or Last.
        Return CType(window.Controls("lstLog"), ListBox).Items.Cast(Of String)().ToArray()
    End Function

    Private Shared Function Bytes(ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Call New Random().NextBytes(data)
        Return data
    End Function

    <Fact>
    Public Sub GetWritesTheServedFileAndStatusShowsItUntilReset()
        ' 1300 bytes need three 512-byte blocks, so the transfer crosses block boundaries.
        Dim served1300 As Byte() = Bytes(1300)
        File.WriteAllBytes(Path.Combine(served, "served.bin"), served1300)
        Assert.Contains(Run(1, "served.bin"), Function(line) line.StartsWith("Transfer: action 1,") AndAlso line.Contains(", status 0, mode 1, size 1300,"))
        Assert.Equal(served1300, File.ReadAllBytes(local))
        Assert.Equal(100, CType(window.Controls("prgProgress"), ProgressBar).Value)
        Assert.StartsWith("Status: action 1, host 127.0.0.1, remote file served.bin,", Run(3).Last())
        ' Resetting clears the remembered transfer, so the next status query takes the else
        ' branch.
        Run(4)
        Assert.StartsWith("Status: no transfer", Run(3).Last())
    End Sub

    <Fact>
    Public Sub PutLeavesTheLocalFileInTheServedFolder()
        Dim sent As Byte() = Bytes(1024)
        File.WriteAllBytes(local, sent)
        Assert.Contains(Run(2, "sent.bin"), Function(line) line.Contains(", status 0, mode 1, size 1024,"))
        Assert.Equal(sent, File.ReadAllBytes(Path.Combine(served, "sent.bin")))
    End Sub

    <Fact>
    Public Sub FailedGetsShowTheirStatusAndRetransmits()
        Assert.Contains(Run(1, "missing.bin"), Function(line) line.Contains(", status 1, "))
        ' With the server gone, the read request (opcode 1) gets no reply, so the control
        ' retransmits it and then gives up with status 101.
        server.Kill()
        server.WaitForExit()
        Dim log As String() = Run(1, "missing.bin")
        Assert.Contains("Retransmit: opcode 1, block 0, size 0", log)
        Assert.Contains(log, Function(line) line.Contains(", status 101, "))
        ' Get's return code is logged after the events raised during the call, so it is the last
        ' line.
        Assert.Equal("Get returned 101", log.Last())
    End Sub
End Class
