' Stand-in for the Windows serial driver's DataReceived event, which Mono never raises: a
' background thread watches one SerialPort and, while it is open and has bytes to read, raises
' its DataReceived as Windows does. On Windows it does nothing.
Public Module SerialPortEvents
    Public Sub Watch(ByVal port As System.IO.Ports.SerialPort)
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Exit Sub
        End If

        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim raise = GetType(System.IO.Ports.SerialPort).GetMethod("OnDataReceived", flags, Nothing, {GetType(System.IO.Ports.SerialDataReceivedEventArgs)}, Nothing)
        Dim args = Activator.CreateInstance(GetType(System.IO.Ports.SerialDataReceivedEventArgs), flags, Nothing, {System.IO.Ports.SerialData.Chars}, Nothing)
        Dim disposed As Boolean = False
        AddHandler port.Disposed, Sub() disposed = True

        Dim watcher As New Threading.Thread(
            Sub()
                While Not disposed
                    Try
                        If port.IsOpen AndAlso port.BytesToRead > 0 Then
                            raise.Invoke(port, {args})
                        End If
                    Catch
                    End Try
                    Threading.Thread.Sleep(10)
                End While
            End Sub)
        watcher.IsBackground = True
        watcher.Start()
    End Sub
End Module
