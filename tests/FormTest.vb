<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives the program as it joins itself: MainForm's default instance, shown, its controls used and
' its message loop pumped. COM1 has the receiver stand-in on it, COM2 a device that the test
' answers for. Modal windows are answered from inside their own loops: a message box is noted in
' Messages and closed, the file dialog gets Chosen (Nothing cancels it).
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly Form As MainForm
    Protected ReadOnly Probe As New SerialDevice()
    Protected ReadOnly Messages As New List(Of String)
    Protected Chosen As String
    Private ReadOnly modals As New Timer With {.Interval = 50}
    Private answered As Form

    Protected Sub New()
        SerialDevice.Ports("COM1") = New Receiver()
        SerialDevice.Ports("COM2") = Probe
        serialport.dir = Nothing
        AddHandler modals.Tick, AddressOf Answer
        modals.Start()
        Form = Global.XmodemUploader.My.MyProject.Forms.MainForm
        Form.Show()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        Dim modal As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso f IsNot answered)
        If modal Is Nothing Then Return
        answered = modal
        Dim text = modal.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If text IsNot Nothing Then
            Messages.Add(CStr(text.GetValue(modal)))
            modal.Close()
        ElseIf Chosen Is Nothing Then
            modal.CancelButton.PerformClick()
        Else
            modal.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Chosen
            modal.AcceptButton.PerformClick()
        End If
    End Sub

    ' Pumps the message loop until done() holds, failing after the given seconds.
    Protected Sub Pump(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 10)
        Dim deadline As Date = Now.AddSeconds(seconds)
        While Not done() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        Assert.True(done(), "timed out")
    End Sub

    ' A file of the given size with random bytes.
    Protected Function Image(ByVal size As Integer) As String
        Dim bytes(size - 1) As Byte
        Dim random As New Random()
        random.NextBytes(bytes)
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllBytes(path, bytes)
        Return path
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        modals.Stop()
        ' Runs what a DataReceived handler may still be waiting for, so that this Close can't hang.
        Application.DoEvents()
        If Not Form.IsDisposed Then Form.Close()
    End Sub
End Class
