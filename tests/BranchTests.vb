' The branches that the jobs rest on, each once. COM2's device answers for the receiver here.
Public Class BranchTests
    Inherits FormTest

    ' Sends the program one byte, as the receiver would, and returns what the program wrote back.
    Private Function Answer(ByVal reply As Byte) As Byte()
        ' Cleared under the lock that SerialDevice.Receive takes, so only what the program writes
        ' after this reply is returned.
        SyncLock Probe.Written
            Probe.Written.Clear()
        End SyncLock
        ' Deliver queues the byte and raises DataReceived on a pool thread, so the program answers
        ' while Pump runs the message loop.
        Probe.Send({reply})
        ' Returns as soon as any byte has come back. The array holds whatever had arrived by then.
        Pump(Function() Probe.Written.Count > 0)
        Return Probe.Written.ToArray()
    End Function

    ' The 132-byte XMODEM frame of a block, padded with &H1A.
    Private Function Frame(ByVal block As Byte, ByVal data As IEnumerable(Of Byte)) As Byte()
        ' Pads to 128 bytes. The 72 bytes left of a 200-byte image get 56 bytes of &H1A. More than
        ' 128 bytes of data would make Repeat's count negative and throw.
        Dim body As Byte() = data.Concat(Enumerable.Repeat(CByte(&H1A), 128 - data.Count())).ToArray()
        ' SOH, then the block and its complement (block 2 gives 2, 253), then the body's sum mod
        ' 256: the same checks Receiver.Take makes.
        Return New Byte() {1, block, CByte(255 - block)}.Concat(body).Concat({CByte(body.Sum(Function(b) CInt(b)) Mod 256)}).ToArray()
    End Function

    <Fact>
    Public Sub FramesAreResentOnNakPaddedAtTheEndAndFollowedByEot()
        ' 200 bytes fill block 1 with bytes 0 to 127 and block 2 with the other 72 plus padding.
        serialport.dir = Image(200)
        Dim data As Byte() = IO.File.ReadAllBytes(serialport.dir)
        ' Index 1 is COM2, so the probe answers for the receiver.
        Form.PortSelector.SelectedIndex = 1
        Form.FlashButton.PerformClick()
        ' The first NAK is the request that starts sending.
        Assert.Equal(Frame(1, data.Take(128)), Answer(serialport.Nak))
        Assert.Equal("状态：正在发送", Form.StatusLabel.Text)
        Assert.False(Form.TimeoutTimer.Enabled)
        ' A second NAK gets the same block again, unchanged.
        Assert.Equal(Frame(1, data.Take(128)), Answer(serialport.Nak))
        Assert.Equal(Frame(2, data.Skip(128)), Answer(serialport.Ack))
        Assert.Equal(Frame(2, data.Skip(128)), Answer(serialport.Nak))
        ' An ACK of the last block is answered with EOT.
        Assert.Equal({serialport.EndOfTransmission}, Answer(serialport.Ack))
        ' An ACK after EOT is answered with EOT once more, and the finished status is checked only
        ' after it.
        Assert.Equal({serialport.EndOfTransmission}, Answer(serialport.Ack))
        Assert.Equal("状态：数据发送完毕", Form.StatusLabel.Text)
        Assert.Equal(100, Form.SendProgress.Value)
    End Sub

    <Fact>
    Public Sub CancelEndsTheTransfer()
        serialport.dir = Image(200)
        Form.PortSelector.SelectedIndex = 1
        Form.FlashButton.PerformClick()
        Answer(serialport.Nak)
        ' A CAN from the receiver ends the transfer; the form falls back to its idle status.
        Probe.Send({serialport.CAN})
        Pump(Function() Form.StatusLabel.Text = "状态：无操作")
        Assert.Contains("请求终止传送！", Form.LogBox.Text)
        Assert.True(Form.FlashButton.Enabled And Form.BrowseButton.Enabled And Form.PortSelector.Enabled)
    End Sub

    <Fact>
    Public Sub NoRequestTimesOut()
        serialport.dir = Image(200)
        Form.PortSelector.SelectedIndex = 1
        ' Shortened so the wait for a request runs out quickly, since the probe never sends a NAK.
        Form.TimeoutTimer.Interval = 100
        Form.FlashButton.PerformClick()
        Pump(Function() Form.StatusLabel.Text = "状态：等待超时")
        Assert.True(Form.FlashButton.Enabled And Form.BrowseButton.Enabled And Form.PortSelector.Enabled)
        Assert.Empty(Probe.Written)
    End Sub

    <Fact>
    Public Sub BrowseRefusesAWrongSizeAndACancel()
        ' One byte short of 1048576 is refused.
        Chosen = Image(1048575)
        Form.BrowseButton.PerformClick()
        ' Nothing makes FormTest cancel the file dialog.
        Chosen = Nothing
        Form.BrowseButton.PerformClick()
        Assert.Equal({"二进制文件大小必须为1M！", "二进制文件未选择！"}, Messages)
        Assert.Equal("", Form.FilePathBox.Text)
        ' Stays as FormTest's constructor left it, since neither choice was kept.
        Assert.Null(serialport.dir)
    End Sub

    <Fact>
    Public Sub FlashWithoutImageAsksForOne()
        Form.PortSelector.SelectedIndex = 1
        Form.FlashButton.PerformClick()
        Assert.Equal({"请先选择要刷入的文件！"}, Messages)
        Assert.Equal("状态：无操作", Form.StatusLabel.Text)
    End Sub

    <Fact>
    Public Sub PortThatFailsToOpenIsReset()
        ' Without a device on COM2, Open throws IOException naming the port.
        SerialDevice.Ports.Remove("COM2")
        Form.PortSelector.SelectedIndex = 1
        Assert.Contains("COM2", Assert.Single(Messages))
        Assert.Equal(-1, Form.PortSelector.SelectedIndex)
        Assert.Equal("端口状态：端口未打开", Form.PortStatusLabel.Text)
        Assert.False(Form.EnterButton.Enabled Or Form.SendMmButton.Enabled Or Form.FlashButton.Enabled)
    End Sub
End Class
