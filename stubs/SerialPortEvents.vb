' Stand-in for SerialPort.DataReceived, which Mono never raises. Compiled into the program only on
' a non-Windows build: while SerialPort1 is open, a background thread hands what arrives to Form1's
' own SerialPort1_DataReceived handler, as the real event is raised from a thread other than the
' UI thread. It goes on across the port being closed and opened again, until the form is disposed.
Partial Class Form1

    Private Sub StartSerialPortEvents(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim events As New Threading.Thread(AddressOf RaiseSerialPortEvents)
        events.IsBackground = True
        events.Start()
    End Sub

    Private Sub RaiseSerialPortEvents()
        Do Until IsDisposed
            Try
                If SerialPort1.IsOpen AndAlso SerialPort1.BytesToRead > 0 Then
                    SerialPort1_DataReceived(SerialPort1, Nothing)
                End If
            Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is IO.IOException OrElse TypeOf ex Is ObjectDisposedException
                ' The port or the form was closed while the data was being handed on.
            End Try
            Threading.Thread.Sleep(10)
        Loop
    End Sub

End Class
