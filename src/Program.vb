''' <summary>
''' Hands Form1's SerialPort1 to SerialPortEvents.Watch before Application.Run blocks on the form.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Dim form As New Form1()
        SerialPortEvents.Watch(form.SerialPort1)
        Application.Run(form)
    End Sub
End Module
