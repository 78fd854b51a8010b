' One test for each job of ../shared/JOBS.md.
Public Class StartTest
    ' J1: started as My.MyApplication starts it, the main window opens.
    <Fact>
    Public Sub StartOpensTheMainWindow()
        ' Values are gathered in the tick and checked only after Run returns.
        Dim seen As New List(Of Object)
        ' The half-second gives the form time to load and show before it is looked at.
        Dim look As New Timer With {.Interval = 500, .Enabled = True}
        AddHandler look.Tick, Sub()
                                  look.Stop()
                                  Dim form As MainForm = Global.XmodemUploader.My.MyProject.Forms.MainForm
                                  ' Listed in the same order as the expected array. The three send
                                  ' buttons are still disabled because no port has been chosen
                                  ' yet.
                                  seen.AddRange({form.Visible, form.PortSelector.Items.Contains("COM1"), form.TimeLabel.Text.StartsWith("当前时间："), form.EnterButton.Enabled, form.SendMmButton.Enabled, form.FlashButton.Enabled, form.BrowseButton.Enabled, form.PictureBox1.Image IsNot Nothing, form.EnterButton.Image IsNot Nothing, form.Icon.Width})
                                  ' Closing the main form ends Run.
                                  form.Close()
                              End Sub
        ' Blocks until the form is closed in the tick.
        Global.XmodemUploader.My.MyProject.Application.Run(New String() {})
        Assert.Equal(New Object() {True, True, True, False, False, False, True, True, True, 16}, seen.ToArray())
    End Sub
End Class

''' <summary>
''' xUnit builds a new instance for each test, so FormTest's constructor puts a fresh Receiver on
''' COM1 and this test's probe on COM2 every time.
''' </summary>
Public Class JobTests
    Inherits FormTest

    <Fact>
    Public Sub ChoosePortOpensItAfterClosingTheOldOne()
        Form.PortSelector.SelectedIndex = 0
        ' Choosing COM2 while COM1 is open must close COM1 first without showing a message.
        Form.PortSelector.SelectedIndex = 1
        Assert.Empty(Messages)
        Assert.Equal("端口状态：COM2已打开", Form.PortStatusLabel.Text)
        Assert.True(Form.ComPort.IsOpen)
        Assert.True(Form.EnterButton.Enabled And Form.SendMmButton.Enabled And Form.FlashButton.Enabled)
    End Sub

    <Fact>
    Public Sub ClockShowsTheTime()
        ' Cleared so that Pump can see the clock write it again.
        Form.TimeLabel.Text = ""
        Pump(Function() Form.TimeLabel.Text <> "", 3)
        Assert.StartsWith("当前时间：", Form.TimeLabel.Text)
        ' Substring(5) drops the five-character prefix and parses the rest as a time, which must
        ' lie within the last two seconds.
        Assert.InRange(Now - CDate(Form.TimeLabel.Text.Substring(5)), TimeSpan.Zero, TimeSpan.FromSeconds(2))
    End Sub

    <Fact>
    Public Sub ChooseImageKeepsA1MiBFile()
        ' Exactly 1 MiB is accepted.
        Chosen = Image(1048576)
        Form.BrowseButton.PerformClick()
        Assert.Empty(Messages)
        Assert.Equal(Chosen, Form.FilePathBox.Text)
        Assert.Equal(Chosen, serialport.dir)
    End Sub

    <Fact>
    Public Sub SendEnterStopsAtTheAnswer()
        ' COM1 holds the Receiver, which answers a CR with its prompt.
        Form.PortSelector.SelectedIndex = 0
        Form.EnterButton.PerformClick()
        ' The message box comes first and is closed by FormTest.
        Assert.StartsWith("注意点击(确认)", Assert.Single(Messages))
        Pump(Function() Form.LogBox.Text.Contains("boot>"))
        Assert.False(Form.EnterTimer.Enabled)
        Assert.Equal("状态：无操作", Form.StatusLabel.Text)
    End Sub

    <Fact>
    Public Sub SendMmWakesTheBootLoader()
        Form.PortSelector.SelectedIndex = 0
        ' The Receiver starts waiting for an image after two m's and asks with NAK about once a
        ' second.
        Form.SendMmButton.PerformClick()
        Assert.Equal("状态：正在发送mm", Form.StatusLabel.Text)
        Pump(Function() Form.StatusLabel.Text = "状态：发送mm完成")
        ' The Receiver's NAK shows up in the log as a raw control character.
        Pump(Function() Form.LogBox.Text.Contains(Chr(serialport.Nak)))
    End Sub

    <Fact>
    Public Sub FlashSendsTheImage()
        ' 1048576 bytes make 8192 blocks of 128, so no padding is sent.
        Chosen = Image(1048576)
        Form.PortSelector.SelectedIndex = 0
        Form.SendMmButton.PerformClick()
        Pump(Function() Form.StatusLabel.Text = "状态：发送mm完成")
        Form.BrowseButton.PerformClick()
        Form.FlashButton.PerformClick()
        Assert.Equal("状态：等待请求信号", Form.StatusLabel.Text)
        ' Allows 120 seconds for all 8192 frames and their ACKs.
        Pump(Function() Form.LogBox.Text.Contains("Write Success"), 120)
        Assert.Contains("数据帧发送完毕！", Form.LogBox.Text)
        Assert.Equal("状态：数据发送完毕", Form.StatusLabel.Text)
        Assert.Equal(100, Form.SendProgress.Value)
        Assert.True(Form.FlashButton.Enabled)
        ' The bytes match exactly because the image divides evenly into blocks and the Receiver
        ' writes only data bytes.
        Assert.Equal(IO.File.ReadAllBytes(Chosen), IO.File.ReadAllBytes(Receiver.ImagePath))
    End Sub

    <Fact>
    Public Sub ReceiverLogScrollsToItsEnd()
        Form.PortSelector.SelectedIndex = 1
        Probe.Send(Text.Encoding.ASCII.GetBytes("hello"))
        Pump(Function() Form.LogBox.Text.EndsWith("hello"))
        Assert.Equal(Form.LogBox.Text.Length, Form.LogBox.SelectionStart)
    End Sub

    <Fact>
    Public Sub CloseClosesThePort()
        ' The receiver is still sending: its DataReceived handler is running as the form closes. A
        ' Close that hangs on it is interrupted after 5 s.
        Form.PortSelector.SelectedIndex = 1
        ' Leaves a DataReceived handler running or pending while the form closes.
        Probe.Send({65})
        ' Gives the pool thread time to raise the event before Close.
        Threading.Thread.Sleep(300)
        Dim ui As Threading.Thread = Threading.Thread.CurrentThread
        ' Interrupts the UI thread if Close hangs. Using disposes the timer once Close returns, so
        ' it cannot fire later.
        Using hang As New Threading.Timer(Sub(state) ui.Interrupt(), Nothing, 5000, Threading.Timeout.Infinite)
            Form.Close()
        End Using
        ' ComPort stays reachable after the form is closed, and its port must be shut.
        Assert.False(Form.ComPort.IsOpen)
    End Sub
End Class
