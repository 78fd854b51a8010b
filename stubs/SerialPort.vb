' Stand-in for the framework's System.IO.Ports.SerialPort, compiled into the program off Windows
' only (src/XmodemUploader.vbproj); on Windows the framework's port is used. Mono's SerialPort
' never raises DataReceived and cannot open a pseudo-terminal, and these machines have no
' receiver, so each port name here leads to a SerialDevice in the same process: what the program
' writes goes to the device, and what the device sends waits in a buffer until Read takes it.
Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits Global.System.ComponentModel.Component

        Public Event DataReceived As SerialDataReceivedEventHandler
        Public Property BaudRate As Integer = 9600

        Private name As String = "COM1"
        Private ReadOnly buffer As New Queue(Of Byte)
        Private device As Global.XmodemUploader.SerialDevice

        Public Sub New(ByVal container As Global.System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        ' Only the ports that have a device on them are listed.
        Public Shared Function GetPortNames() As String()
            Return Global.XmodemUploader.SerialDevice.Ports.Keys.ToArray()
        End Function

        Public Property PortName As String
            Get
                Return name
            End Get
            Set(ByVal value As String)
                If IsOpen Then Throw New InvalidOperationException("The port is already open.")
                name = value
            End Set
        End Property

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return device IsNot Nothing
            End Get
        End Property

        Public Sub Open()
            If Not Global.XmodemUploader.SerialDevice.Ports.TryGetValue(PortName, device) Then
                Throw New IOException("The port '" & PortName & "' does not exist.")
            End If
            device.Port = Me
        End Sub

        ' As the framework's port does, Close waits for a DataReceived handler that is running.
        Public Sub Close()
            SyncLock Me
                If device IsNot Nothing Then device.Port = Nothing
                device = Nothing
                SyncLock buffer
                    buffer.Clear()
                End SyncLock
            End SyncLock
        End Sub

        Public Sub Write(ByVal text As String)
            Dim bytes() As Byte = Global.System.Text.Encoding.ASCII.GetBytes(text)
            Write(bytes, 0, bytes.Length)
        End Sub

        Public Sub Write(ByVal bytes() As Byte, ByVal offset As Integer, ByVal count As Integer)
            If device Is Nothing Then Throw New InvalidOperationException("The port is closed.")
            Dim sent(count - 1) As Byte
            Array.Copy(bytes, offset, sent, 0, count)
            device.Receive(sent)
        End Sub

        Public Function Read(ByVal bytes() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            SyncLock buffer
                count = Math.Min(count, buffer.Count)
                For i As Integer = 0 To count - 1
                    bytes(offset + i) = buffer.Dequeue()
                Next
            End SyncLock
            Return count
        End Function

        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock buffer
                    Return buffer.Count
                End SyncLock
            End Get
        End Property

        ' Called by the device. As the framework's port does, DataReceived is raised on a worker
        ' thread, never on the writer's, and under the lock that Close takes. Its event data has no
        ' public constructor, so it is Nothing.
        Friend Sub Deliver(ByVal bytes() As Byte)
            SyncLock buffer
                For Each b As Byte In bytes
                    buffer.Enqueue(b)
                Next
            End SyncLock
            Threading.ThreadPool.QueueUserWorkItem(Sub(state)
                                                       SyncLock Me
                                                           If IsOpen AndAlso BytesToRead > 0 Then RaiseEvent DataReceived(Me, Nothing)
                                                       End SyncLock
                                                   End Sub)
        End Sub
    End Class
End Namespace

' The far end of a stand-in port. This one keeps all that the program wrote to it; a test sends
' the answers itself.
Public Class SerialDevice
    ' The device on each port: the receiver stand-in on COM1. A test may put its own on a port.
    Public Shared ReadOnly Ports As New Dictionary(Of String, SerialDevice) From {{"COM1", New Receiver()}}

    Friend Port As System.IO.Ports.SerialPort
    Public ReadOnly Written As New List(Of Byte)

    Public Overridable Sub Receive(ByVal bytes() As Byte)
        SyncLock Written
            Written.AddRange(bytes)
        End SyncLock
    End Sub

    Public Sub Send(ByVal bytes() As Byte)
        Dim open As System.IO.Ports.SerialPort = Port
        If open IsNot Nothing Then open.Deliver(bytes)
    End Sub
End Class
