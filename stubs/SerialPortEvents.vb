' Stand-in for two things the Windows serial driver does and Mono on a pseudo-terminal does not.
' A background thread watches one SerialPort and, while it is open:
' - raises its DataReceived when it has bytes to read (Mono never raises the event);
' - shows its length and parity on the line: a pseudo-terminal keeps neither (the kernel forces
'   8 bits, no parity), so 7 bits are shown as ISTRIP and a parity as INPCK, beside the baud rate
'   and PARODD that it keeps, with IUTF8 as the mark that it has done so since the port was
'   opened (Open clears them all). These also make each new Open change the line, which the
'   kernel otherwise refuses.
' On Windows it does nothing.
Public Module SerialPortEvents
    Private Declare Function tcgetattr Lib "libc" (ByVal fd As Integer, ByVal termios As Byte()) As Integer
    Private Declare Function tcsetattr Lib "libc" (ByVal fd As Integer, ByVal actions As Integer, ByVal termios As Byte()) As Integer
    Private Const INPCK As UInteger = &O20
    Private Const ISTRIP As UInteger = &O40
    Private Const IUTF8 As UInteger = &O40000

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
                Dim termios(63) As Byte
                While Not disposed
                    Try
                        If port.IsOpen Then
                            Dim fd As Integer = port.BaseStream.GetType().GetField("fd", flags).GetValue(port.BaseStream)
                            Dim line As UInteger = IUTF8 Or If(port.DataBits = 7, ISTRIP, 0UI) Or If(port.Parity = IO.Ports.Parity.None, 0UI, INPCK)
                            tcgetattr(fd, termios)
                            If (BitConverter.ToUInt32(termios, 0) And (IUTF8 Or ISTRIP Or INPCK)) <> line Then
                                BitConverter.GetBytes(BitConverter.ToUInt32(termios, 0) And Not (IUTF8 Or ISTRIP Or INPCK) Or line).CopyTo(termios, 0)
                                tcsetattr(fd, 0, termios)
                            End If
                            If port.BytesToRead > 0 Then
                                raise.Invoke(port, {args})
                            End If
                        End If
                    Catch
                    End Try
                    Threading.Thread.Sleep(5)
                End While
            End Sub)
        watcher.IsBackground = True
        watcher.Start()
    End Sub
End Module
