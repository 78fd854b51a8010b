''' <summary>
''' Sends a binary file to a device over the main form's serial port as XMODEM-style 128-byte frames
''' with an additive checksum, driven by the control bytes the device sends back. While flashflag is
''' set, datareceived answers ACK by sending the next frame through xmodem, NAK by resending the
''' current frame, and CAN by stopping the transfer. Any other byte is echoed to the log. The shared
''' fields dir, length, len and count drive each step, and flaginit both resets the form's buttons
''' and sets flashflag.
''' </summary>
Module serialport


    'SOH START OF HEADAR
    Public StartOfHeader As Byte = &H1
    'END OF TRANSFER 'EOT
    Public EndOfTransmission As Byte = &H4
    'ACK ACKNOLEDGE
    Public Ack As Byte = &H6
    'NAK NOT ACKNOLEDGE
    Public Nak As Byte = &H15
    'CAN CANCEL
    Public CAN As Byte = &H18

    Public bytestoread As Integer
    ''' <summary>
    ''' Received bytes are stored from index 1 onward, which matches the 1-based loop in
    ''' datareceived.
    ''' </summary>
    Public data(4096) As Byte
    ''' <summary>
    ''' One-byte EOT buffer written once every frame has been sent.
    ''' </summary>
    Public cmddata() As Byte = {EndOfTransmission}
    Public ReadIndex As Integer
    Public dir As String
    Public len, length, count As Integer
    Public flashflag, reqflag, entflag As Boolean


    '声明一个子过程 当串口有接受事件时实现 如果是采用查询方式 则不用它也能实现
    Public Sub datareceived()
        ' With no transfer active, any received byte stops the enter timer and restores the idle
        ' buttons, and entflag keeps the idle status text from being set again.
        If flashflag = False Then
            MainForm.EnterTimer.Enabled = False
            flaginit(True, True, True, True, False, True)

            If entflag = False Then
                MainForm.StatusLabel.Text = "状态：无操作"
                entflag = True
            End If

        End If

        bytestoread = MainForm.ComPort.BytesToRead
        MainForm.ComPort.Read(data, 1, bytestoread)
        For ReadIndex = 1 To bytestoread
            If (data(ReadIndex) = Ack) And (flashflag = True) Then

                ' Starting from count 0 with len 3, the first two ACKs send frames 1 and 2. The
                ' third ACK sends EOT and raises count to 3. The fourth ACK sends EOT again, logs
                ' completion and clears flashflag.
                If (count + 1) >= len Then
                    MainForm.ComPort.Write(cmddata, 0, 1)
                    If count = len Then

                        MainForm.LogBox.Text = MainForm.LogBox.Text + vbCrLf + "数据帧发送完毕！" + vbCrLf + "请等待反馈回""Write Success""后再关电源"
                        MainForm.StatusLabel.Text = "状态：数据发送完毕"
                        flaginit(True, True, True, True, False, True)
                        showprogress()

                    End If
                    count = count + 1
                Else
                    count = count + 1
                    xmodem(count)
                    showprogress()
                End If


            ElseIf (data(ReadIndex) = Nak) And (flashflag = True) Then

                ' A NAK resends frame count, or EOT once count has reached len.
                If count >= len Then
                    MainForm.ComPort.Write(cmddata, 0, 1)
                Else
                    xmodem(count)
                End If

                ' Only the first NAK marks sending as started and stops the timeout timer.
                If reqflag = False Then
                    MainForm.StatusLabel.Text = "状态：正在发送"
                    MainForm.TimeoutTimer.Enabled = False
                    reqflag = True
                End If


            ElseIf (data(ReadIndex) = CAN) And (flashflag = True) Then

                MainForm.LogBox.Text = MainForm.LogBox.Text + vbCrLf + "请求终止传送！" + vbCrLf
                MainForm.StatusLabel.Text = "状态：无操作"
                flaginit(True, True, True, True, False, True)
                showprogress()
                reqflag = True


            Else
                ' Non-control bytes, and every byte received outside a transfer, are appended to
                ' the log as characters.
                MainForm.LogBox.Text = MainForm.LogBox.Text + Chr(data(ReadIndex))


            End If


        Next
    End Sub

    ' Protocol xmodem
    'num must not more (length/128)
    Public Sub xmodem(ByVal num As Integer)
        Dim frame(131) As Byte, block As Integer
        Dim sum, i As Integer

        ' Frame 0 carries block 1 and frame 255 wraps to block 0, and frame(2) holds the block's
        ' complement.
        block = (num + 1) Mod 256
        sum = 0

        ' FileGet positions are 1-based, so data byte i of frame num is read from position
        ' i+1+num*128.
        FileOpen(1, dir, OpenMode.Binary)
        For i = 0 To 127
            'the whole file length=length, so...
            If (i + 1 + num * 128) <= length Then
                FileGet(1, frame(i + 3), i + 1 + num * 128)
            Else
                frame(i + 3) = &H1A     '一般其最后一帧为&H1A即26的ASCII码
            End If
            sum = sum + frame(i + 3)
        Next
        FileClose(1)

        ' The checksum is the low byte of the sum of the 128 data bytes, so a sum of 300 gives 44.
        frame(131) = sum Mod 256
        frame(0) = StartOfHeader
        frame(1) = block
        frame(2) = 255 - block
        MainForm.ComPort.Write(frame, 0, 132)

    End Sub

    '初始化界面按钮
    Public Sub flaginit(ByVal browse As Boolean, ByVal sendenter As Boolean, ByVal sendmm As Boolean, ByVal flash As Boolean, ByVal flashing As Boolean, ByVal combo As Boolean)
        flashflag = flashing
        MainForm.SendMmButton.Enabled = sendmm
        MainForm.EnterButton.Enabled = sendenter
        MainForm.BrowseButton.Enabled = browse
        MainForm.FlashButton.Enabled = flash
        MainForm.PortSelector.Enabled = combo

    End Sub
    Public Sub showprogress()
        ' Because count ends one past len, this guard keeps the progress value at or below 100.
        If count <= len Then
            ' len must be nonzero.
            MainForm.SendProgress.Value = (count * 100) \ len
        End If
    End Sub


End Module
