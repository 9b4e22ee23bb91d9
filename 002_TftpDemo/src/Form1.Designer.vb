<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHost = New System.Windows.Forms.Label()
        Me.txtHost = New System.Windows.Forms.TextBox()
        Me.lblRemoteFile = New System.Windows.Forms.Label()
        Me.txtRemoteFile = New System.Windows.Forms.TextBox()
        Me.lblLocalFile = New System.Windows.Forms.Label()
        Me.txtLocalFile = New System.Windows.Forms.TextBox()
        Me.lblOperation = New System.Windows.Forms.Label()
        Me.cboOperation = New System.Windows.Forms.ComboBox()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.prgProgress = New System.Windows.Forms.ProgressBar()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'lblHost
        '
        Me.lblHost.Location = New System.Drawing.Point(12, 15)
        Me.lblHost.Name = "lblHost"
        Me.lblHost.Size = New System.Drawing.Size(80, 20)
        Me.lblHost.Text = "Host:"
        '
        'txtHost
        '
        Me.txtHost.Location = New System.Drawing.Point(100, 12)
        Me.txtHost.Name = "txtHost"
        Me.txtHost.Size = New System.Drawing.Size(400, 20)
        '
        'lblRemoteFile
        '
        Me.lblRemoteFile.Location = New System.Drawing.Point(12, 41)
        Me.lblRemoteFile.Name = "lblRemoteFile"
        Me.lblRemoteFile.Size = New System.Drawing.Size(80, 20)
        Me.lblRemoteFile.Text = "Remote file:"
        '
        'txtRemoteFile
        '
        Me.txtRemoteFile.Location = New System.Drawing.Point(100, 38)
        Me.txtRemoteFile.Name = "txtRemoteFile"
        Me.txtRemoteFile.Size = New System.Drawing.Size(400, 20)
        '
        'lblLocalFile
        '
        Me.lblLocalFile.Location = New System.Drawing.Point(12, 67)
        Me.lblLocalFile.Name = "lblLocalFile"
        Me.lblLocalFile.Size = New System.Drawing.Size(80, 20)
        Me.lblLocalFile.Text = "Local file:"
        '
        'txtLocalFile
        '
        Me.txtLocalFile.Location = New System.Drawing.Point(100, 64)
        Me.txtLocalFile.Name = "txtLocalFile"
        Me.txtLocalFile.Size = New System.Drawing.Size(400, 20)
        '
        'lblOperation
        '
        Me.lblOperation.Location = New System.Drawing.Point(12, 94)
        Me.lblOperation.Name = "lblOperation"
        Me.lblOperation.Size = New System.Drawing.Size(80, 20)
        Me.lblOperation.Text = "Operation:"
        '
        'cboOperation
        '
        Me.cboOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperation.Location = New System.Drawing.Point(100, 91)
        Me.cboOperation.Name = "cboOperation"
        Me.cboOperation.Size = New System.Drawing.Size(200, 21)
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(310, 90)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(75, 23)
        Me.btnRun.Text = "Run"
        '
        'prgProgress
        '
        Me.prgProgress.Location = New System.Drawing.Point(12, 122)
        Me.prgProgress.Name = "prgProgress"
        Me.prgProgress.Size = New System.Drawing.Size(488, 20)
        '
        'lstLog
        '
        Me.lstLog.HorizontalScrollbar = True
        Me.lstLog.Location = New System.Drawing.Point(12, 150)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(488, 212)
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(512, 374)
        Me.Controls.Add(Me.lblHost)
        Me.Controls.Add(Me.txtHost)
        Me.Controls.Add(Me.lblRemoteFile)
        Me.Controls.Add(Me.txtRemoteFile)
        Me.Controls.Add(Me.lblLocalFile)
        Me.Controls.Add(Me.txtLocalFile)
        Me.Controls.Add(Me.lblOperation)
        Me.Controls.Add(Me.cboOperation)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.prgProgress)
        Me.Controls.Add(Me.lstLog)
        Me.Name = "Form1"
        Me.Text = "TFTP Demo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHost As System.Windows.Forms.Label
    Friend WithEvents txtHost As System.Windows.Forms.TextBox
    Friend WithEvents lblRemoteFile As System.Windows.Forms.Label
    Friend WithEvents txtRemoteFile As System.Windows.Forms.TextBox
    Friend WithEvents lblLocalFile As System.Windows.Forms.Label
    Friend WithEvents txtLocalFile As System.Windows.Forms.TextBox
    Friend WithEvents lblOperation As System.Windows.Forms.Label
    Friend WithEvents cboOperation As System.Windows.Forms.ComboBox
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents prgProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lstLog As System.Windows.Forms.ListBox

End Class
