''' <summary>
''' Drives a serial-port flashing workflow from a WinForms window. Choosing a port opens it and
''' enables the action buttons, and choosing a 1 MiB file records its path in serialport.dir. The
''' Enter, mm and Flash buttons then set shared state on serialport through flaginit and its fields,
''' and they start timers that write to the port or end a wait. Data that arrives on the port is
''' handed to serialport.datareceived on the UI thread.
''' </summary>
Public Class MainForm
    Delegate Sub DataReceivedCallback()

    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '关闭窗体时，关闭串口
        ComPort.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '主窗体加载时
        Dim i As Integer
        ' The port list is built only here, so ports that appear later are not listed until the
        ' form loads again.
        PortSelector.Items.Clear()
        Dim ports() As String = System.IO.Ports.SerialPort.GetPortNames()
        ' With no ports, UBound returns -1 and the loop does not run.
        For i = 0 To UBound(ports)
            PortSelector.Items.Add(ports(i))
        Next
        PortSelector.SelectedIndex = -1
        serialport.flashflag = False
        serialport.entflag = True
        FlashButton.Enabled = False
        SendMmButton.Enabled = False
        EnterButton.Enabled = False
        FilePathBox.Text = ""
        LogBox.Text = ""
        TimeLabel.Text = "当前时间：" & Now()
    End Sub

    Private Sub PortSelector_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortSelector.SelectedIndexChanged
        '选择串口号的下拉列表
        Try
            ' SerialPort cannot change PortName while it is open, so the old port is closed before
            ' the new selection is applied.
            If ComPort.IsOpen Then
                '判断若已打开串口，关闭
                ComPort.Close()
            End If
            If PortSelector.SelectedIndex <> -1 Then
                '打开串口
                ComPort.PortName = PortSelector.SelectedItem.ToString()
                ComPort.Open()
                PortStatusLabel.Text = "端口状态：" & PortSelector.SelectedItem.ToString() & "已打开"
                FlashButton.Enabled = True
                SendMmButton.Enabled = True
                EnterButton.Enabled = True
            Else
                PortStatusLabel.Text = "端口状态：端口未打开"
                FlashButton.Enabled = False
                SendMmButton.Enabled = False
                EnterButton.Enabled = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Resetting to -1 raises SelectedIndexChanged again and takes the else branch, so a
            ' port that failed to open leaves the buttons disabled.
            PortSelector.SelectedIndex = -1
        End Try
    End Sub

    Private Sub ComPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles ComPort.DataReceived
        '事件串口收到数据
        Try
            ' DataReceived fires on a thread-pool thread. BeginInvoke runs the handler on the UI
            ' thread, so it can touch controls, without blocking the receive thread: ComPort.Close
            ' waits for that thread, so the form can close while the receiver is still sending.
            Me.BeginInvoke(New DataReceivedCallback(AddressOf serialport.datareceived))
        Catch ex As Exception
            ' This only catches failures to post the call, such as when the form handle is gone.
            ' Errors inside datareceived happen later on the UI thread and are not caught here.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub LogBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogBox.TextChanged
        '用于显示最新内容
        LogBox.SelectionStart = LogBox.Text.Length
        ' Moving the caret to the end before scrolling keeps the newest log text in view.
        LogBox.ScrollToCaret()
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        '打开想要烧写的文件
        FirmwareDialog.FileName = ""
        ' FileName was cleared first, so an empty name afterwards means the dialog was cancelled.
        FirmwareDialog.ShowDialog()
        If FirmwareDialog.FileName = "" Then
            MsgBox("二进制文件未选择！", MsgBoxStyle.Information, "提示框")
        Else
            ' 1048576 bytes is exactly 1 MiB. Any other size is rejected, and the previous path is
            ' kept.
            If FileLen(FirmwareDialog.FileName) <> 1048576 Then
                MsgBox("二进制文件大小必须为1M！", MsgBoxStyle.Information, "提示框")
            Else
                FilePathBox.Text = FirmwareDialog.FileName
                serialport.dir = FirmwareDialog.FileName
            End If
        End If
    End Sub

    Private Sub FlashButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlashButton.Click
        '执行刷入事件
        If serialport.dir <> "" Then
            ' Counts 128-byte blocks, rounding up.
            serialport.len = FileLen(serialport.dir) \ 128
            ' For example, 1048576 \ 128 is 8192 with no remainder, so len stays 8192. A 1000-byte
            ' file gives 7, and its remainder raises that to 8.
            If FileLen(serialport.dir) Mod 128 > 0 Then
                serialport.len = serialport.len + 1
            End If
            ' length holds the byte count, while len holds the block count.
            serialport.length = FileLen(serialport.dir)
            serialport.flaginit(False, False, False, False, True, False)
            serialport.reqflag = False
            ' Unless something disables TimeoutTimer first, its tick ends the wait and marks a
            ' timeout.
            TimeoutTimer.Enabled = True
            StatusLabel.Text = "状态：等待请求信号"
            serialport.count = 0
            serialport.showprogress()
        Else
            MsgBox("请先选择要刷入的文件！", MsgBoxStyle.Information, "提示框")
        End If
    End Sub
    Private Sub ClockTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClockTimer.Tick
        '当前时间显示
        TimeLabel.Text = "当前时间：" & Now()
    End Sub

    Private Sub EnterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnterButton.Click
        '发送回车
        MsgBox("注意点击(确认)后再打开接收机电源，否则不能正确切换到刷入状态！", MsgBoxStyle.Information, "友情提示")
        ' EnterTimer writes a carriage return on every tick, and nothing in this class disables
        ' it.
        EnterTimer.Enabled = True
        StatusLabel.Text = "状态：发送Enter"
        serialport.entflag = False
        serialport.flaginit(True, False, False, False, False, False)
    End Sub
    Private Sub EnterTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnterTimer.Tick
        '定时发送进入刷入模式
        ComPort.Write(vbCr)
    End Sub
    Private Sub SendMmButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendMmButton.Click
        '发送mm
        ComPort.Write("m")
        StatusLabel.Text = "状态：正在发送mm"
        serialport.flaginit(True, False, False, False, False, False)
        MmTimer.Enabled = True
    End Sub
    Private Sub MmTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MmTimer.Tick
        '定时器发送mm
        ComPort.Write("m")
        MmTimer.Enabled = False
        StatusLabel.Text = "状态：发送mm完成"
        serialport.flaginit(True, True, True, True, False, True)
    End Sub

    Private Sub TimeoutTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeoutTimer.Tick
        '发送请求超时
        serialport.flaginit(True, True, True, True, False, True)
        StatusLabel.Text = "状态：等待超时"
        serialport.reqflag = True
        TimeoutTimer.Enabled = False
    End Sub

End Class
