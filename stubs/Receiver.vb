' Stand-in for the receiver's boot loader, the device at the far end of the serial port, which
' these machines lack. It is worked out from the program's own protocol: a CR gets a prompt;
' "mm" makes it wait for an image, asking for it with NAK about once a second until the first
' frame comes; XMODEM frames (checksum, 128 data bytes) are answered with ACK or NAK; at EOT the
' image is written to ImagePath and it says "Write Success".
Public Class Receiver
    Inherits SerialDevice

    ' Where the image received last is written.
    Public Shared ReadOnly ImagePath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "received.bin")

    Private ReadOnly frame As New List(Of Byte)
    Private ReadOnly image As New System.IO.MemoryStream()
    Private mcount, block As Integer
    Private loading As Boolean
    Private nakTimer As System.Threading.Timer

    Public Overrides Sub Receive(ByVal bytes() As Byte)
        SyncLock frame
            For Each b As Byte In bytes
                If loading Then
                    Take(b)
                ElseIf b = 13 Then
                    mcount = 0
                    Say(vbCrLf & "boot>")
                ElseIf b = AscW("m") Then
                    mcount = mcount + 1
                    If mcount = 2 Then
                        Say(vbCrLf & "Waiting for image..." & vbCrLf)
                        loading = True
                        block = 0
                        image.SetLength(0)
                        nakTimer = New System.Threading.Timer(AddressOf AskForImage, Nothing, 1000, 1000)
                    End If
                End If
            Next
        End SyncLock
    End Sub

    Private Sub AskForImage(ByVal state As Object)
        SyncLock frame
            If nakTimer IsNot Nothing Then Send({serialport.Nak})
        End SyncLock
    End Sub

    Private Sub Take(ByVal b As Byte)
        If nakTimer IsNot Nothing Then
            nakTimer.Dispose()
            nakTimer = Nothing
        End If
        If frame.Count = 0 AndAlso b = serialport.EndOfTransmission Then
            Send({serialport.Ack})
            System.IO.File.WriteAllBytes(ImagePath, image.ToArray())
            Say(vbCrLf & "Write Success" & vbCrLf)
            loading = False
            mcount = 0
            Return
        End If
        frame.Add(b)
        If frame.Count < 132 Then Return
        Dim sum As Integer = 0
        For i As Integer = 3 To 130
            sum = sum + frame(i)
        Next
        Dim whole As Boolean = frame(0) = serialport.StartOfHeader AndAlso frame(2) = 255 - frame(1) AndAlso frame(131) = sum Mod 256
        If whole AndAlso frame(1) = (block + 1) Mod 256 Then
            image.Write(frame.ToArray(), 3, 128)
            block = block + 1
            Send({serialport.Ack})
        ElseIf whole AndAlso frame(1) = block Mod 256 Then
            Send({serialport.Ack})
        Else
            Send({serialport.Nak})
        End If
        frame.Clear()
    End Sub

    Private Sub Say(ByVal text As String)
        Send(System.Text.Encoding.ASCII.GetBytes(text))
    End Sub
End Class
