' Stand-in for the laboratory balance: it opens a pseudo-terminal, links COMn to it in the
' current directory and answers the program's commands from a state of its own, kept while it
' runs. While the port's baud rate, length or parity differ from its own it answers nothing.
' Options: --port COM5 --baud 2400 --length 7 --parity even|odd|none --locked --pause
' --filter 0|1 --no-filter
Module Balance
    Private Declare Function posix_openpt Lib "libc" (ByVal flags As Integer) As Integer
    Private Declare Function grantpt Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function unlockpt Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function ptsname Lib "libc" (ByVal fd As Integer) As IntPtr
    Private Declare Function OpenPath Lib "libc" Alias "open" (ByVal path As String, ByVal flags As Integer) As Integer
    Private Declare Function ReadFd Lib "libc" Alias "read" (ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
    Private Declare Function WriteFd Lib "libc" Alias "write" (ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
    Private Declare Function symlink Lib "libc" (ByVal target As String, ByVal linkpath As String) As Integer
    Private Declare Function tcgetattr Lib "libc" (ByVal fd As Integer, ByVal termios As Byte()) As Integer
    Private Declare Function tcsetattr Lib "libc" (ByVal fd As Integer, ByVal actions As Integer, ByVal termios As Byte()) As Integer
    Private Declare Sub cfmakeraw Lib "libc" (ByVal termios As Byte())

    Private ReadOnly BaudBits As New Dictionary(Of Integer, UInteger) From {
        {600, &O10}, {1200, &O11}, {2400, &O13}, {4800, &O14}, {9600, &O15}, {19200, &O16}, {38400, &O17}}

    Private ReadOnly Texts As New Dictionary(Of String, String) From {
        {"TN", "SIM-220"}, {"SN", "T3071529"}, {"ID", "LAB-007"}, {"VR", "1.04"}}
    Private ReadOnly Categories As String() = {"1,bASIC,Basic functions", "2,out,Data output", "3,CAL,Calibration"}
    ' class no, item no, upper limit, initial, command, display, description, captions
    Private ReadOnly Functions As String() = {
        "1,1,2,1,#COND,Cond,Response speed,Fast,Middle,Slow",
        "1,2,0,2,#DF,dF,Display refresh,Off,0.1 s,0.2 s,0.5 s,1 s,1.5 s,2 s,2.5 s,3 s,4 s,5 s",
        "1,3,1,0,#LOCK,LoCK,Password lock,Off,On",
        "2,1,4,0,#CINT,Cint,Output interval,Off,1 s,2 s,5 s,10 s",
        "2,2,3,0,#OUTM,outM,Output mode,Key,Auto,Stream,Interval"}
    ' The setting of each command, and the highest setting it takes.
    Private ReadOnly Values As New Dictionary(Of String, Integer)
    Private ReadOnly Limits As New Dictionary(Of String, Integer)

    Sub Main(ByVal args As String())
        Dim opt As New Dictionary(Of String, String)
        For i = 0 To args.Length - 1
            If args(i).StartsWith("--") Then
                opt(args(i)) = If(i + 1 < args.Length AndAlso Not args(i + 1).StartsWith("--"), args(i + 1), "")
            End If
        Next
        Dim port As String = If(opt.ContainsKey("--port"), opt("--port"), "COM5")
        Dim baud As Integer = If(opt.ContainsKey("--baud"), CInt(opt("--baud")), 2400)
        Dim length As Integer = If(opt.ContainsKey("--length"), CInt(opt("--length")), 7)
        Dim parity As String = If(opt.ContainsKey("--parity"), opt("--parity").ToLower, "even")
        Dim wanted As UInteger = BaudBits(baud) Or If(length = 8, &O60UI, &O40UI) Or
            If(parity = "none", 0UI, &O400UI) Or If(parity = "odd", &O1000UI, 0UI)

        For Each f In Functions
            Dim field = f.Split(","c)
            Values(field(4)) = If(field(4) = "#LOCK", If(opt.ContainsKey("--locked"), 1, 0), CInt(field(3)) + 1)
            Limits(field(4)) = CInt(field(2))
        Next
        Limits("#DF") = 10
        Limits("#CINT") = 24
        Values("#CINT") = 5
        Values("#PUSE") = If(opt.ContainsKey("--pause"), 1, 0)
        If Not opt.ContainsKey("--no-filter") Then
            Values("FL") = If(opt.ContainsKey("--filter"), CInt(opt("--filter")), 0)
            Limits("FL") = 1
        End If

        Dim master As Integer = posix_openpt(&H2 Or &H100)
        grantpt(master)
        unlockpt(master)
        Dim slaveName As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(ptsname(master))
        Dim slave As Integer = OpenPath(slaveName, &H2 Or &H100)
        Dim termios(63) As Byte
        tcgetattr(slave, termios)
        cfmakeraw(termios)
        tcsetattr(slave, 0, termios)
        IO.File.Delete(port)
        symlink(slaveName, port)
        Console.WriteLine("Balance on {0} ({1}) at {2}, {3}, {4}", port, slaveName, baud, length, parity)

        Dim buf(255) As Byte
        Dim line As String = ""
        While True
            Dim n As Integer = ReadFd(master, buf, New IntPtr(buf.Length)).ToInt32
            If n <= 0 Then
                Threading.Thread.Sleep(10)
                Continue While
            End If
            For Each ch As Char In Text.Encoding.ASCII.GetString(buf, 0, n)
                If ch <> vbCr And ch <> vbLf Then
                    line &= ch
                ElseIf line <> "" Then
                    ' The program's side shows 7 bits as ISTRIP and a parity as INPCK where the
                    ' pseudo-terminal keeps no CS7 or PARENB, and IUTF8 once it has done so since
                    ' the port was opened (stubs/SerialPortEvents.vb).
                    Dim marked As Date = Now.AddSeconds(2)
                    Do
                        tcgetattr(slave, termios)
                        If (BitConverter.ToUInt32(termios, 0) And &O40000UI) <> 0 Or Now > marked Then Exit Do
                        Threading.Thread.Sleep(2)
                    Loop
                    Dim iflag As UInteger = BitConverter.ToUInt32(termios, 0)
                    Dim cflag As UInteger = BitConverter.ToUInt32(termios, 8)
                    If (iflag And &O40UI) <> 0 Then cflag = cflag And Not &O60UI Or &O40UI
                    If (iflag And &O20UI) <> 0 Then cflag = cflag Or &O400UI
                    If (cflag And &O11477UI) = wanted Then
                        For Each answer In Reply(line)
                            Dim bytes = Text.Encoding.ASCII.GetBytes(answer & vbCrLf)
                            WriteFd(master, bytes, New IntPtr(bytes.Length))
                        Next
                    End If
                    line = ""
                End If
            Next
        End While
    End Sub

    ''' <summary>
    ''' The lines that answer one command; none for ?FL on a balance without the filter.
    ''' </summary>
    Private Function Reply(ByVal command As String) As List(Of String)
        Dim answers As New List(Of String)
        Dim ack As String = ChrW(6)

        If command = "OFF" Or command = "ON" Then
            answers.Add(ack)
        ElseIf command = "?CAT" Or command = "?FNC" Then
            If command = "?CAT" Then
                answers.AddRange(Categories)
            Else
                For Each f In Functions
                    Dim field As New List(Of String)(f.Split(","c))
                    field.Insert(3, Values(field(4)).ToString)
                    answers.Add(String.Join(",", field))
                Next
            End If
            answers.Add("END")
        ElseIf command.StartsWith("?") AndAlso Texts.ContainsKey(command.Substring(1)) Then
            answers.Add(command.Substring(1) & "," & Texts(command.Substring(1)))
        ElseIf command.StartsWith("?") AndAlso Values.ContainsKey(command.Substring(1)) Then
            answers.Add(command.Substring(1) & "," & Values(command.Substring(1)).ToString("00"))
        ElseIf command = "?FL" Then
        ElseIf command.StartsWith("ID,") AndAlso command.Length >= 4 AndAlso command.Length <= 10 Then
            Texts("ID") = command.Substring(3)
            answers.Add(ack)
        Else
            Dim field = command.Split(","c)
            Dim value As Integer
            If field.Length = 2 AndAlso Limits.ContainsKey(field(0)) AndAlso Integer.TryParse(field(1), value) AndAlso
               value >= 0 AndAlso value <= Limits(field(0)) Then
                Values(field(0)) = value
                answers.Add(ack)
            Else
                answers.Add("NG")
            End If
        End If
        Return answers
    End Function
End Module
